' Reads electronic-invoice XML files into a grid and passes each one to ProcessRecord, either one
' chosen file at a time or a whole directory handed to a background job. Load builds the shared
' helpers once, attaches HandleResponse to the background callback and may start an import by
' itself. Most toolbar handlers share the bEnableEvents guard: they clear it on entry and restore
' it in Finally, so a click that arrives while one is running is ignored. BuildDataTable rebuilds
' _resultTable and binds it to GridControl, and GetNewRowTable appends to that table. The book
' datasets are rebuilt for each company before its record is processed.
Imports System.IO
Imports System.Threading
Imports System.Xml
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.Multiempresa
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects.Complementos
Imports LORVAVEX.MINETRA.WinForms.Common.Classes
Imports LORVAVEX.EVRERA.BackgroundTask
Imports LORVAVEX.EVRERA.Controls
Imports LORVAVEX.EVRERA.[GLOBAL]

Partial Public NotInheritable Class AutoImportForm
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

#Region " Class Variables "

#Region "Controllers"

#Region "Business Engines and Collections"

#End Region

#End Region

#Region "Delegates and Callbacks"

#End Region

#Region "Other Controllers"

#End Region

#End Region

    ''' <summary>
    '''Cargamos el formulario con los datos solicitados
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub AutoImportForm_Load(sender As Object, e As EventArgs) _
        Handles MyBase.Load
        ' InitializeCompany runs before the bStart check, so the one-time guard below does not
        ' cover it.
        InitializeCompany()

        If Not bStart Then Return

        ' bStart is cleared before bEnableEvents is tested, so setup is attempted at most once,
        ' even when events were off at that moment and the method returned early.
        bStart = False

        If Not bEnableEvents Then Return

        bEnableEvents = False
        Cursor = Cursors.WaitCursor

        SetProgramMessage("Iniciando el formulario ")
        FormNameBarStaticItem.Caption = Name

        Try

            _connectionString = CONFIG.SystemConnectionString

            _originalProjectCode = CType(CONFIG.ProjectCode, Integer)

            _fileMover = New FileProcessor

            _companyLogBal = New CLS_BitacoraMultiempresa_BAL

            _fileList = New List(Of FileInfo)

            _filesByGroup = New Dictionary(Of String, List(Of FileInfo))

            _backgroundCallback = New CLS_BackgroundCallBack()
            ' HandleResponse is attached here, before any handler can start a job through
            ' _backgroundCallback, so responses from the jobs started by tsbGenerar and
            ' descargarxmlmasi have a receiver.
            AddHandler _backgroundCallback.GralCallBack, AddressOf HandleResponse

            _loadingSplash = New CTRL_LoadingSplash(Me, CTRL_LoadingSplash.eLoadingType.TypeCube, DevExpress.Utils.HorzAlignment.Default)

            'Inicializa variables y propiedades
            Me.LoadSettings()
            Me.RefreshCompanyLookup()

            ' The guard is reopened before the automatic click below, so a handler that tests
            ' bEnableEvents, as most handlers in this form do, is not refused.
            bEnableEvents = True

            ' In department mode the form starts its import by itself. The same flag also
            ' suppresses the error dialog in Catch and the row colouring in grdView_RowStyle.
            If IsMultiempresaUsingDepartment Then AutoImportBarButtonItem.PerformClick()

        Catch ex As Exception
            If Not IsMultiempresaUsingDepartment Then MessageBox.Show(ex.Message + BREAK_LINE + ex.StackTrace, TIT_ERRORPROC, MessageBoxButtons.OK, MessageBoxIcon.Information)
        Finally
            ' Events are re-enabled even after a failure, so the form stays usable; the start
            ' guard, cleared before Try, stays off.
            bEnableEvents = True
            SetProgramMessage(String.Empty)
            Cursor = Cursors.Default
        End Try


    End Sub

#Region " Button Events "

#Region "Validador XML archivos"

    ''' <summary>
    ''' Imports one XML file. When a project is picked, the file goes to that project only.
    ''' Otherwise its Receptor and Emisor RFCs choose which configured companies receive it.
    ''' </summary>
    Private Sub tsbRevisar_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs)

        If bEnableEvents Then

            bEnableEvents = False

            Cursor = Cursors.WaitCursor

            SetProgramMessage("Seleccionando la ruta del archivo xml...")

            Try

                Dim xmlPath As String

                xmlPath = CLS_FileAccess.PerformOpenFileDialog(
                    "Registro",
                    CFDI_SEARCH_PATTERN_XML,
                    ""
                )

                If (Not String.IsNullOrWhiteSpace(xmlPath)) Then

                    If MessageBox.Show(
                            "¿Inserta el xml del registro " + xmlPath.Trim(),
                        Text, MessageBoxButtons.YesNo, MessageBoxIcon.Information
                    ) = DialogResult.Yes Then

                        ProgressBarControlAdd1.ShowWaitForm()
                        ProgressBarControlAdd1.SetWaitFormCaption("Procesando pólizas de contabilidad electrónica...")
                        ProgressBarControlAdd1.SetWaitFormDescription("Esta operación no tardará demasiado tiempo...")

                        ' Each import binds a fresh, empty table. GetNewRowTable appends to
                        ' whatever DataTable is bound here, so rows from earlier runs are dropped.
                        _resultTable = BuildDataTable()

                        GridControl.DataSource = _resultTable

                        'Valores por default para el X mes
                        Dim default_YearNumber As String = TextEdit3.Text
                        ' TextEdit3 supplies the year and TextEdit1 the month, both passed as raw
                        ' text. The folder value is fixed at 1 for every record.
                        Dim default_MonthNumber As String = TextEdit1.Text
                        Dim default_Folder_Aux As Integer = 1

                        ' An EditValue above zero means a project was chosen, and the file goes
                        ' straight to it with no RFC check.
                        If (ProjectLookUpEdit.EditValue > 0) Then

                            ' ActivateProject runs before the BAL is created, so the six datasets
                            ' take bal.ConnectionString as it stands after activation.
                            ActivateProject(CInt(ProjectLookUpEdit.EditValue))

                            Dim bitacoraInfo As CLS_BitacoraInfo = Nothing
                            Dim registro As New CLS_gMaestraInfo()
                            Dim bal As New CLS_gMaestraBAL()
                            Dim cnx As New CLS_gMaestraDAL()
                            Dim req As New CLS_CompaniaBAL()

                            _companyInfo = req.GetCompaniaInfo()

                            ' Main and Copy open the same book. Subset, Four, Five and Notes each
                            ' open a different book, and all six use TSB_GENCOMERCIOEXT.
                            _bookDatasetMain = New CLS_BookDataset(BK_CLIENTES, TSB_GENCOMERCIOEXT, Nothing, bal.ConnectionString)
                            _bookDatasetCopy = New CLS_BookDataset(BK_CLIENTES, TSB_GENCOMERCIOEXT, Nothing, bal.ConnectionString)
                            _bookDatasetSubset = New CLS_BookDataset(BK_PRODUCTOSSERVICIOS, TSB_GENCOMERCIOEXT, Nothing, bal.ConnectionString)
                            _bookDatasetFour = New CLS_BookDataset(BK_CONCEPTOSNOIMEXDif, TSB_GENCOMERCIOEXT, Nothing, bal.ConnectionString)
                            _bookDatasetFive = New CLS_BookDataset(BK_IngresosOtros, TSB_GENCOMERCIOEXT, Nothing, bal.ConnectionString)
                            _bookDatasetNotes = New CLS_BookDataset(BK_ReporteInformativo, TSB_GENCOMERCIOEXT, Nothing, bal.ConnectionString)

                            Dim drbitacora As DataRow = ImportXmlFile(
                                _generalConfig,
                                xmlPath,
                                default_YearNumber,
                                bitacoraInfo
                            )


                            ProcessRecord(drbitacora,
                                default_Folder_Aux,
                                bitacoraInfo,
                                default_MonthNumber,
                                default_YearNumber
                            )

                        Else

                            ' With no project picked, the file is read as text and parsed only to
                            ' find the two RFCs used for matching.
                            Dim xmlt As String = _fileMover.ReadFileText(xmlPath)

                            If (Not String.IsNullOrEmpty(xmlt)) Then

                                Dim Fachxml As XmlDocument = New XmlDocument()

                                Fachxml.LoadXml(xmlt)

                                Dim RFCRec As String = _fileMover.GetXmlAttributeValue(Fachxml, "Receptor", "Rfc")
                                Dim RFCEmisor As String = _fileMover.GetXmlAttributeValue(Fachxml, "Emisor", "Rfc")

                                SetProgramMessage("Actualizando registro de la contabilidad Electrónica")

                                ' Both RFCs must be present. If either is missing, nothing is
                                ' processed and no message is shown, because the no-match warning
                                ' sits inside this If.
                                If (Not String.IsNullOrEmpty(RFCRec)) AndAlso (Not String.IsNullOrEmpty(RFCEmisor)) Then

                                    Dim nxml As Integer = 0

                                    Dim tmp0 As CLS_gConfigMultiempresa_Info

                                    ' Every matching config is processed, not only the first. For
                                    ' example, if the Receptor RFC matches company A and the
                                    ' Emisor RFC matches company B, the file is registered twice
                                    ' and nxml ends at 2.
                                    For Each tmp0 In _companyConfigs

                                        If tmp0.RFC = RFCRec OrElse tmp0.RFC = RFCEmisor Then

                                            ActivateProject(tmp0.IdProject)

                                            Dim bitacoraInfo As CLS_BitacoraInfo = Nothing
                                            Dim registro As New CLS_gMaestraInfo()
                                            Dim bal As New CLS_gMaestraBAL()
                                            Dim cnx As New CLS_gMaestraDAL()
                                            Dim req As New CLS_CompaniaBAL()

                                            _companyInfo = req.GetCompaniaInfo()

                                            _bookDatasetMain = New CLS_BookDataset(
                                                BK_CLIENTES,
                                                TSB_GENCOMERCIOEXT,
                                                Nothing,
                                                bal.ConnectionString
                                            )

                                            _bookDatasetCopy = New CLS_BookDataset(
                                                BK_CLIENTES,
                                                TSB_GENCOMERCIOEXT,
                                                Nothing,
                                                bal.ConnectionString
                                            )

                                            _bookDatasetSubset = New CLS_BookDataset(
                                                BK_PRODUCTOSSERVICIOS,
                                                TSB_GENCOMERCIOEXT,
                                                Nothing,
                                                bal.ConnectionString
                                            )

                                            _bookDatasetFour = New CLS_BookDataset(
                                                BK_CONCEPTOSNOIMEXDif,
                                                TSB_GENCOMERCIOEXT,
                                                Nothing,
                                                bal.ConnectionString
                                            )

                                            _bookDatasetFive = New CLS_BookDataset(
                                                BK_IngresosOtros,
                                                TSB_GENCOMERCIOEXT,
                                                Nothing,
                                                bal.ConnectionString
                                            )

                                            _bookDatasetNotes = New CLS_BookDataset(
                                                BK_ReporteInformativo,
                                                TSB_GENCOMERCIOEXT,
                                                Nothing,
                                                bal.ConnectionString
                                            )

                                            ' This path builds the row through GetNewRowTable, so
                                            ' each matching company adds its own row to the grid.
                                            Dim drbitacora As DataRow = GetNewRowTable(
                                                _generalConfig,
                                                xmlPath,
                                                default_YearNumber,
                                                bitacoraInfo
                                            )

                                            ProcessRecord(drbitacora,
                                                default_Folder_Aux,
                                                bitacoraInfo,
                                                default_MonthNumber,
                                                default_YearNumber
                                            )

                                            nxml += 1

                                        End If

                                    Next

                                    ' Reached only when both RFCs were present and no config
                                    ' matched either one.
                                    If nxml <= 0 Then

                                        MessageBox.Show(
                                            "El xml que se está tratando de registrar no corresponde con alguna empresa.",
                                            TIT_ERRORPROC, MessageBoxButtons.OK,
                                            MessageBoxIcon.Information
                                        )

                                    End If
                                End If

                            End If

                        End If

                    End If

                End If

            Catch ex As Exception

                MessageBox.Show(ex.Message + BREAK_LINE + ex.StackTrace, TIT_ERRORPROC, MessageBoxButtons.OK, MessageBoxIcon.Information)

            Finally

                bEnableEvents = True

                Cursor = Cursors.Default

                SetProgramMessage(String.Empty)

                ' The wait form is shown only after the user confirms, so it is closed only if it
                ' is actually visible.
                If ProgressBarControlAdd1.IsSplashFormVisible Then

                    ProgressBarControlAdd1.CloseWaitForm()

                End If

            End Try

        End If
    End Sub

#End Region

#Region "Busca y Lee archivo xml"


    ''' <summary>
    ''' Hands a folder scan to a background thread. This handler only gathers the criteria and
    ''' returns.
    ''' </summary>
    Private Sub tsbGenerar_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs)

        Dim sourcePath As String

        If bEnableEvents Then

            bEnableEvents = False

            Cursor = Cursors.WaitCursor


            Try

                ' The table is rebuilt before the folder dialog, so even a cancelled selection
                ' leaves an empty grid.
                _resultTable = BuildDataTable()


                GridControl.DataSource = _resultTable

                sourcePath = CLS_Directory.SelectPath()



                If (Not String.IsNullOrEmpty(sourcePath)) Then


                    If MessageBox.Show(
                            "¿Busca y lee el archivo xml?" + sourcePath.Trim(),
                        Text, MessageBoxButtons.YesNo, MessageBoxIcon.Information
                    ) = DialogResult.Yes Then


                        Dim parametersRead As New DirectoryScanJob()

                        parametersRead.Form = Me
                        parametersRead.FileName = sourcePath

                        ' IIf evaluates both arguments, so CInt(EditValue) runs even when no
                        ' project is picked. Depth receives the project id, or 0 when none is
                        ' picked.
                        parametersRead.Depth = CInt(IIf(ProjectLookUpEdit.EditValue > 0, CInt(ProjectLookUpEdit.EditValue), 0))
                        parametersRead.Owner = CStr(IIf(Not String.IsNullOrEmpty(ProjectLookUpEdit.Text), ProjectLookUpEdit.Text, String.Empty))

                        ' Here TextEdit1, the month box in tsbRevisar, feeds Folder, and
                        ' TextEdit3, the year box, feeds Pattern.
                        parametersRead.Folder = TextEdit1.Text
                        parametersRead.Pattern = TextEdit3.Text

                        ' The range defaults to DateTime.MinValue through now. Each bound is
                        ' replaced only when its box has text. Date.Parse uses the current culture
                        ' and throws on text it cannot read; Catch then reports the error and no
                        ' job starts.
                        parametersRead.FromDate = DateTime.MinValue
                        parametersRead.ToDate = DateTime.Now

                        If Not String.IsNullOrEmpty(StartDateEdit.Text) Then

                            parametersRead.FromDate = Date.Parse(CStr(StartDateEdit.EditValue))

                        End If

                        If Not String.IsNullOrEmpty(LookUpEdit2.Text) Then

                            parametersRead.ToDate = Date.Parse(
                                CStr(LookUpEdit2.EditValue)
                            )
                        End If

                        ' RunSearch runs on the new thread. The guard and cursor are restored in
                        ' Finally as soon as RunMethod returns.
                        _backgroundCallback.RunMethod(New Thread(AddressOf parametersRead.RunSearch))

                    End If
                End If

            Catch ex As Exception

                MessageBox.Show(ex.Message + BREAK_LINE + ex.StackTrace, TIT_ERRORPROC, MessageBoxButtons.OK, MessageBoxIcon.Information)

            Finally

                bEnableEvents = True

                Cursor = Cursors.Default

                If ProgressBarControlAdd1.IsSplashFormVisible Then

                    ProgressBarControlAdd1.CloseWaitForm()

                End If

            End Try

        End If


    End Sub

#End Region

#Region "Descarga Cat Satelite y consolida"

    'Descarga masiva de archivos xml 
    Private Sub descargarxmlmasi_btn_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs)

        Dim param As BookSearchCriteria

        If bEnableEvents Then

            bEnableEvents = False

            Try

                param = New BookSearchCriteria

                param.Form = Me
                param.Depth = CInt(IIf(ProjectLookUpEdit.EditValue > 0, CInt(ProjectLookUpEdit.EditValue), 0))
                param.Owner = CStr(IIf(Not String.IsNullOrEmpty(ProjectLookUpEdit.Text), ProjectLookUpEdit.Text, String.Empty))
                ' In this handler TextEdit1 feeds FileName and TextEdit3 feeds Folder.
                param.FileName = TextEdit1.Text
                param.Folder = TextEdit3.Text

                param.FromDate = DateTime.MinValue
                param.ToDate = DateTime.Now

                If Not String.IsNullOrEmpty(StartDateEdit.Text) Then

                    param.FromDate = Date.Parse(CStr(StartDateEdit.EditValue))

                End If

                If Not String.IsNullOrEmpty(LookUpEdit2.Text) Then

                    param.ToDate = Date.Parse(
                        CStr(LookUpEdit2.EditValue)
                    )
                End If

                ' The job starts only if at least one of the three filter boxes has text. When all
                ' three are empty, the click does nothing and shows no message.
                If Not String.IsNullOrEmpty(FolderTextEdit.Text) OrElse Not String.IsNullOrEmpty(PatternTextEdit.Text) OrElse Not String.IsNullOrEmpty(OwnerTextEdit.Text) Then

                    Dim filterJob As New BookFilterJob()

                    ' The criteria travel inside filterJob.Filter, while the three boxes also set
                    ' the job's own Folder, Pattern and Owner.
                    filterJob.Filter = param
                    filterJob.Folder = FolderTextEdit.Text
                    filterJob.Pattern = PatternTextEdit.Text
                    filterJob.Owner = OwnerTextEdit.Text

                    _backgroundCallback.RunMethod(New Thread(AddressOf filterJob.RunFilteredSearch))

                End If

            Catch ex As Exception

                ' The message appears only outside department mode and leaves out the stack trace,
                ' unlike the other handlers.
                If Not IsMultiempresaUsingDepartment Then

                    MessageBox.Show(String.Format("Error al generar los datos de catalogo satelite y descargar archivos: {0}",
                        ex.Message), Text, MessageBoxButtons.OK, MessageBoxIcon.Information)

                End If

            Finally

                ' This handler never changes the cursor, so Finally only releases the guard.
                bEnableEvents = True


            End Try

        End If
    End Sub

#End Region

#End Region

#Region " Document Layout Template "

    Private Sub PrintTSButton_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs)

        ' The Return is before Try, so a refused click leaves bEnableEvents as it was.
        If Not bEnableEvents Then Return

        bEnableEvents = False

        Try

            Cursor = Cursors.WaitCursor

            ' The empty Catch discards any preview error without a message, while Finally still
            ' restores the guard and cursor.
            GridControl.ShowPrintPreview()

        Catch

        Finally

            bEnableEvents = True

            Cursor = Cursors.Default

        End Try
    End Sub

    Private Sub ExportButton_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs)

        If Not bEnableEvents Then Return

        bEnableEvents = False

        Try

            Cursor = Cursors.WaitCursor

            ' The export works from GridControl, so it contains whatever rows the last import left
            ' in _resultTable.
            CLS_Excel.ExportAndOpenExcelFile(GridControl)

        Catch ex As Exception

            MessageBox.Show(ex.Message + BREAK_LINE + ex.StackTrace, TIT_ERRORPROC, MessageBoxButtons.OK, MessageBoxIcon.Information)

        Finally

            bEnableEvents = True

            Cursor = Cursors.Default

        End Try
    End Sub

#End Region

#Region " GridViews "

#Region "  Construcción y destrucción de la tabla "

    ''' <summary>
    ''' Builds the 29-column table that backs the grid. Each DataColumn created from a name alone
    ''' holds strings, and the array order sets the column order. If two constants shared a value,
    ''' Columns.Add would throw DuplicateNameException.
    ''' </summary>
    Private Function BuildDataTable() As DataTable

        Dim objTbl As New DataTable
        Dim Fields() As String = {COL_CONCEPTO, COL_VALOR, COL_ESTADO, COL_PROJECT, COL_TAS, COL_CUENTA, COL_FOLIO_ANEXO, COL_CONC, COL_CONC_ANEXO, COL_CUENTA_B, COL_ANEXO, COL_ANEXO_ID_CTA_B, COL_ANEXO_ID_CTA_S, COL_FOLIO, COL_TIPORX_ID, COL_RFC_RECEPTOR, COL_NUMINTERNO, COL_NOMBRE_RECEPTOR, COL_TIPOPROVEEDOR, COL_TIPOOPERACION, COL_PAISRESIDENCIA, COL_NACIONALIDAD, COL_TIPOTASA, COL_TIPOTASAIVA, COL_PAIS, COL_NOMBREESTADO, COL_PROV_NACION, COL_DESTINO, COL_NOMBREPROVEEDOR}

        For Each field As String In Fields

            Dim col As New DataColumn(field)

            objTbl.Columns.Add(col)

        Next

        Return objTbl

    End Function

#End Region

    Private Sub grdView_RowStyle(sender As Object, e As DevExpress.XtraGrid.Views.Grid.RowStyleEventArgs)

        Dim state As String

        If Not IsMultiempresaUsingDepartment Then

            Try

                ' Negative row handles, such as group rows, are skipped because they have no data
                ' cell to read.
                If 0 <= e.RowHandle Then

                    ' DBNull is checked first because CStr on DBNull throws InvalidCastException.
                    If Not IsDBNull(
                        GridView.GetRowCellValue(
                            e.RowHandle,
                            GridView.Columns(COL_ESTADO)
                        )) Then

                        state = CStr(
                            GridView.GetRowCellValue(
                                e.RowHandle,
                                GridView.Columns(COL_ESTADO)
                            ))

                        If Not String.IsNullOrEmpty(state) Then

                            ' Only the exact text "1" is coloured. For example, "01" or "1 " keep
                            ' the default look.
                            If state = "1" Then

                                e.Appearance.BackColor = Color.Salmon

                                e.Appearance.BackColor2 = Color.SeaShell

                            End If

                        End If

                    End If

                End If

            Catch ex As Exception
                MessageBox.Show(ex.Message + BREAK_LINE + ex.StackTrace, TIT_ERRORPROC, MessageBoxButtons.OK, MessageBoxIcon.Information)
            End Try

        End If
    End Sub

#End Region

#Region " Form and Activity Methods "

#Region "  Reconocimiento de Archivos xml bajo un directorio"

    Private Sub SearchPathTSButton_ButtonPressed(sender As Object, e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs)

        Try

            ' A cancelled dialog leaves SelectedPath as it was, so the box is only filled on OK.
            If FolderBrowserDialog.ShowDialog() <> DialogResult.OK Then Return

            If String.IsNullOrEmpty(FolderBrowserDialog.SelectedPath) Then Return

            ' The sender must be a ButtonEdit. Otherwise TryCast yields Nothing and the assignment
            ' throws into Catch.
            TryCast(sender, DevExpress.XtraEditors.ButtonEdit).Text = FolderBrowserDialog.SelectedPath

        Catch ex As Exception

            MessageBox.Show(ex.Message + BREAK_LINE + ex.StackTrace, TIT_ERRORPROC, MessageBoxButtons.OK, MessageBoxIcon.Information)

        End Try
    End Sub

#End Region

#Region "Ver catalogo de cuentas"

    Private Sub tgv_Contab_electro_btn_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs)

        If Not bEnableEvents Then Return

        bEnableEvents = False

        Try

            Dim SubsetInfo As CLS_SubsetInfo

            ' The subset is fetched, or created when absent, through the multi-company log BAL.
            ' Only its Id is used below.
            SubsetInfo = New CLS_BitacoraMultiempresa_BAL().GetOrCreateSubsetGenericBitacoraMultiempresa()

            Dim sts As New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_SubSet

            Dim subsetfrom As New LORVAVEX.MINETRA.WinForms.eBook.CLS_Subset

            ' The subset is opened by that Id with an empty Hashtable and True.
            subsetfrom.PerformSubSet(SubsetInfo.Id, New Hashtable(), True)
        Catch ex As Exception

            MessageBox.Show(ex.Message & BREAK_LINE & ex.StackTrace, "Error al abrir el subset de contabilidad electrónica", MessageBoxButtons.OK, MessageBoxIcon.Error)

        Finally

            ' Finally hands back the bEnableEvents guard this handler took.
            bEnableEvents = True

            ' The cursor is reset even though this handler never sets it to wait.
            Cursor = Cursors.Default

        End Try

    End Sub

#End Region

#Region "Registro de xml en la tabla"

    ''' <summary>
    ''' Builds one grid row from an XML file, adds it to the bound table and returns it so the
    ''' caller can pass it to ProcessRecord.
    ''' </summary>
    Public Function GetNewRowTable(configInfo As CLS_GeneralConfigInfo, xmlPath As String, yearNumber As String, ByRef bitacoraInfo As CLS_BitacoraInfo) As DataRow

        Dim ioBal As New CLS_IoXMLBAL()

        ' The BAL uses the book connection string, not the _connectionString saved at Load.
        ioBal.ConnectionString = CONFIG.CONN_STRING_BOOK

        ' The bound DataTable is passed in, so GridControl.DataSource must be the table from
        ' BuildDataTable. bitacoraInfo is ByRef, so whatever GetXmlFileInfo leaves in it reaches
        ' the caller and then ProcessRecord.
        Dim newRow As DataRow = ioBal.GetXmlFileInfo(configInfo.TipoFecha, xmlPath, yearNumber, TryCast(GridControl.DataSource, DataTable), bitacoraInfo, False)

        ' The row is added here, so callers must not add it again. If DataSource is not a
        ' DataTable, TryCast gives Nothing and this line throws.
        TryCast(GridControl.DataSource, DataTable).Rows.Add(newRow)

        ' Read after GetXmlFileInfo and overwritten on every call, so _foreignTradeList holds only
        ' the last file's list.
        _foreignTradeList = ioBal.ComplementoComercioExteriorInfoFile

        ' DoEvents lets the grid repaint between files. Toolbar clicks that arrive meanwhile are
        ' refused by the guards that check bEnableEvents, because the caller has cleared it.
        Application.DoEvents()

        Return newRow

    End Function

#End Region

#End Region

End Class
