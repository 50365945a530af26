' Loads invoice records from text files into a grid and then writes each record into a database,
' logging the outcome of every record. Files come from one picked file, a picked folder, up to
' three configured folders or a branch's folder, and every route goes through ImportDocument,
' which parses a file and appends one string row per record to the table that m_DataSource and the
' grid share. ImportComprobante then picks the target database by matching issuer and receiver
' RFCs against the company connection list. Import creates the master and voucher records, or
' marks the row as rejected and moves its file to the error folder. Handlers that check
' bEnableEvents do nothing while another handler has cleared it, and LoadImportOptions fills the
' configuration and folder paths that the imports read.
Imports System.IO
Imports LORVAVEX.EVRERA.GUI
Imports LORVAVEX.EVRERA.GLOBAL

Imports System.Globalization
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks
Imports LORVAVEX.MINETRA.WinForms.eBook
Imports LORVAVEX.MINETRA.WinForms.Common.Classes

Namespace Forms
''' <summary>
''' Each import route fills the same grid table, so rows from successive files accumulate until a
''' handler replaces the table with a fresh one from CreateSourceTable.
''' </summary>
Public Class ImportInvoicesForm

    ''' <summary>
    ''' Grid table of parsed records. It is replaced at load and on each TXT or folder import, and
    ''' it is always assigned to the grid at the same moment, so ImportDocument can build rows from
    ''' this field and add them through the grid's DataSource.
    ''' </summary>
    Private m_DataSource As DataTable = Nothing
    Private generalConfigBAL As CLS_GeneralConfigBAL
    ''' <summary>
    ''' General configuration read at load. It supplies the error and processed folders and, when no
    ''' branch book exists, the comma-separated list of XML folders.
    ''' </summary>
    Private m_GeneralConfigInfo As CLS_GeneralConfigInfo
    ''' <summary>
    ''' Company data read at form load. Import falls back to CompanyInfo when the company read
    ''' through the current connection comes back empty.
    ''' </summary>
    Private CompanyBAL As New CLS_CompaniaBAL
    Private CompanyInfo As New CLS_CompaniaInfo

    ''' <summary>
    ''' Optional branch number as text. When it is set, LoadImportOptions converts it with CDec and
    ''' selects that branch, which starts the branch import through
    ''' SucursalLookUpEdit_EditValueChanged.
    ''' </summary>
    Public Property SucursalParam As String
    Private m_ConnectionString As String
    Public Property ConnectionString() As String
        Get
            Return m_ConnectionString
        End Get
        Set(ByVal Value As String)
            m_ConnectionString = Value
        End Set
    End Property

    Private Sub ImportInvoicesForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Sets the thread culture to Mexican Spanish before anything is parsed or formatted, so
        ' culture-sensitive conversions of dates and numbers follow that culture.
        System.Threading.Thread.CurrentThread.CurrentCulture = New CultureInfo("es-MX")
        Try
            ' Without company data the form offers to open the company configuration, and it
            ' closes whatever the answer is, so no import can run until that data exists.
            CompanyInfo = CompanyBAL.GetCompaniaInfo()
            If CompanyInfo Is Nothing Then
                Dim resultMsg As Windows.Forms.DialogResult = MessageBox.Show(String.Format("Configure los datos de la compañia antes de continuar.{0}¿Abrir configuración?", vbCrLf), "", MessageBoxButtons.YesNo, MessageBoxIcon.Information)
                If resultMsg = Windows.Forms.DialogResult.Yes Then
                    Dim Empresa As Integer = 0
                    Dim BookInfo As New CLS_BookInfo
                    Dim BookBAL As New CLS_Book
                    ' Finds the book by name and opens its editor modally. The Using block
                    ' disposes the editor when the dialog returns.
                    BookInfo = BookBAL.GetBook("eFact_CompanyInfo")
                    Using xEBC As New xEBC110014
                        xEBC.BookId = BookInfo.Id
                        xEBC.ShowDialog()
                    End Using
                End If
                Me.Close()
                Me.Dispose()
                Exit Sub
            End If
        Catch ex As Exception
            ' An error while reading the company is shown but does not stop the form from loading.
            MessageBox.Show(ex.Message, "", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
        ' Loading needs both bStart and bEnableEvents to be set. Both are cleared while options
        ' load and set again in Finally, so a failure inside LoadImportOptions still leaves events
        ' enabled.
        If bStart Then
            bStart = False
            If bEnableEvents Then
                bEnableEvents = False
                Cursor = Cursors.WaitCursor
                SetProgramMessage("Cargando módulo.")
                FormNameBarStaticItem.Caption = Name
                Try
                    Try
                        Call LoadImportOptions()
                    Catch ex As Exception
                        MessageBox.Show(ex.Message + vbCrLf + ex.StackTrace, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End Try
                Finally
                    bStart = True
                    bEnableEvents = True
                    SetProgramMessage("")
                    Cursor = Cursors.Default
                End Try
            End If
        End If
    End Sub

    Private Sub ImportTXTBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles ImportTXTBarButtonItem.ItemClick
        ' Parses one chosen text file into a fresh grid table and then imports every row that file
        ' produced.
        If bEnableEvents Then
            Dim FilePath As String
            Dim ErrorPath As String
            Dim ProcessedPath As String
            Dim BitacoraInfo As CLS_BitacoraInfo
            Dim ImportDT As DataTable
            Dim RowsIndex As Integer
            Dim Row As DataRow
            bEnableEvents = False
            Cursor = Cursors.WaitCursor
            SetProgramMessage("Iniciando proceso de importacion.")
            Try
                FilePath = CLS_FileAccess.PerformOpenFileDialog("Importacion de txt",
                                                          "txt files (*.txt)|*.txt",
                                                          ".txt")
                ' A cancelled dialog gives an empty path, and in that case nothing happens.
                If Not String.IsNullOrWhiteSpace(FilePath) Then

                    SplashScreenManager2.ShowWaitForm()
                    SplashScreenManager2.SetWaitFormCaption("Obteniendo información")
                    SplashScreenManager2.SetWaitFormDescription("Validando txt...")
                    ' Because the table is fresh, the table that ImportDocument returns holds only
                    ' this file's rows, so the loop below covers exactly those rows.
                    m_DataSource = CreateSourceTable()
                    Me.ValidatedFilesGridControl.DataSource = m_DataSource
                    ErrorPath = ImportErrorPathButtonEdit.Text
                    ProcessedPath = ImportProcesedPathButtonEdit.Text
                    ' BitacoraInfo stays Nothing here because ImportComprobante makes its own new
                    ' log entry for each record.
                    BitacoraInfo = Nothing
                    ' RowsIndex starts at 1 for the progress text, as in "1 de 3". Import then
                    ' focuses grid row Counter - 1, which is the row being imported.
                    RowsIndex = 1
                    ImportDT = ImportDocument(m_GeneralConfigInfo, FilePath, ProcessedPath, ErrorPath, BitacoraInfo)

                    For Each Row In ImportDT.Rows
                        SplashScreenManager2.SetWaitFormCaption("Importando comprobantes")
                        SplashScreenManager2.SetWaitFormDescription(String.Format("{0} de {1}", RowsIndex, ImportDT.Rows.Count))
                        ImportComprobante(Row, RowsIndex, BitacoraInfo, ProcessedPath, ErrorPath)
                        RowsIndex = RowsIndex + 1
                    Next


                End If
            Catch ex As Exception
                MessageBox.Show(ex.Message + vbCrLf + ex.StackTrace, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Finally
                bEnableEvents = True
                Cursor = Cursors.Default
                SetProgramMessage("")
                ' The wait form may never have opened, for example when the dialog was cancelled,
                ' so it is closed only when it is visible.
                If SplashScreenManager2.IsSplashFormVisible Then SplashScreenManager2.CloseWaitForm()
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Lets the user pick a folder and imports every .txt file below it into a freshly replaced
    ''' grid table. The processed and error folders are passed on so rejected files can be moved.
    ''' </summary>
    Private Sub DirectoryBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles DirectoryBarButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            Cursor = Cursors.WaitCursor
            Try
                m_DataSource = CreateSourceTable()
                Me.ValidatedFilesGridControl.DataSource = m_DataSource
                Dim sPath As String = CLS_Directory.SelectPath()
                If Not String.IsNullOrEmpty(sPath) Then
                    GetDirectoryFiles(sPath, True)
                End If
            Catch ex As Exception
                MessageBox.Show(ex.Message + vbCrLf + ex.StackTrace, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Finally
                bEnableEvents = True
                Cursor = Cursors.Default
                If SplashScreenManager2.IsSplashFormVisible Then SplashScreenManager2.CloseWaitForm()
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Runs only while bEnableEvents is set. It clears the flag for its duration and restores it in
    ''' Finally, together with the status message and the wait form.
    ''' </summary>
    Private Sub StartBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs)
        If bEnableEvents Then
            Dim ErrorPath As String
            Dim ProcessedPath As String
            Dim BitacoraInfo As CLS_BitacoraInfo
            Dim RowsIndex As Integer
            bEnableEvents = False
            SetProgramMessage("Iniciando importacion al sistema.")
            Try
                If TryCast(ValidatedFilesGridControl.DataSource, DataTable).Rows.Count > 0 Then
                    ErrorPath = ImportErrorPathButtonEdit.Text
                    ProcessedPath = ImportProcesedPathButtonEdit.Text
                    BitacoraInfo = New CLS_BitacoraInfo
                    SplashScreenManager2.ShowWaitForm()
                    SplashScreenManager2.SetWaitFormCaption("Importando al sistema.")
                    RowsIndex = 1
                    For Each Row As DataRow In TryCast(ValidatedFilesGridControl.DataSource, DataTable).Rows
                    Next
                End If
            Catch ex As Exception
                MessageBox.Show(ex.Message + vbCrLf + ex.StackTrace, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Finally
                bEnableEvents = True
                SetProgramMessage("")
                If SplashScreenManager2.IsSplashFormVisible Then SplashScreenManager2.CloseWaitForm()
            End Try
        End If

    End Sub
    ''' <summary>
    ''' Scans up to three configured folders in turn. A folder whose text equals one already scanned
    ''' is skipped so its files are not imported twice, and a folder that does not exist is skipped
    ''' silently. The grid table is not replaced here, so new rows are appended to what is already
    ''' shown.
    ''' </summary>
    Private Sub SearchBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles SearchBarButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            Cursor = Cursors.WaitCursor
            Try
                If Not String.IsNullOrEmpty(ImportXmlPathButtonEdit.Text) Then
                    If Directory.Exists(ImportXmlPathButtonEdit.Text) Then
                        GetDirectoryFiles(ImportXmlPathButtonEdit.Text, True)
                    End If
                End If
                If Not String.IsNullOrEmpty(ImportXMLRecibidasEdit.Text) AndAlso ImportXMLRecibidasEdit.Text <> ImportXmlPathButtonEdit.Text Then
                    If Directory.Exists(ImportXMLRecibidasEdit.Text) Then
                        GetDirectoryFiles(ImportXMLRecibidasEdit.Text, True)
                    End If
                End If
                If Not String.IsNullOrEmpty(ImportXMLRecibosEdit.Text) AndAlso ImportXMLRecibosEdit.Text <> ImportXmlPathButtonEdit.Text AndAlso ImportXMLRecibosEdit.Text <> ImportXMLRecibidasEdit.Text Then
                    If Directory.Exists(ImportXMLRecibosEdit.Text) Then
                        GetDirectoryFiles(ImportXMLRecibosEdit.Text, True)
                    End If
                End If
            Catch ex As Exception
                MessageBox.Show(ex.Message + vbCrLf + ex.StackTrace, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Finally
                bEnableEvents = True
                Cursor = Cursors.Default
            End Try
        End If
    End Sub
    Private Sub PreviewBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles PreviewBarButtonItem.ItemClick
        ValidatedFilesGridControl.ShowPrintPreview()
    End Sub
    Private Sub ExcelBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles ExcelBarButtonItem.ItemClick
        CLS_Excel.ExportAndOpenExcelFile(ValidatedFilesGridControl)
    End Sub
    ''' <summary>
    ''' Highlights rows whose IsValid is "2", the value Import writes for rejected, duplicate or
    ''' failed records. Rows from cargaSourceTable start as "1" or "0" and keep the default look.
    ''' </summary>
    Private Sub RowStryle(sender As Object, e As DevExpress.XtraGrid.Views.Grid.RowStyleEventArgs) Handles ValidateFiles1GridView.RowStyle
        Try
            ' Negative handles belong to group or special rows, which have no data cells.
            If e.RowHandle >= 0 Then
                If Not IsDBNull(ValidateFiles1GridView.GetRowCellValue(e.RowHandle, ValidateFiles1GridView.Columns("IsValid"))) Then
                    Dim cellValue As String = ""
                    ' The column holds strings, so the value is compared directly with "2".
                    cellValue = ValidateFiles1GridView.GetRowCellValue(e.RowHandle, ValidateFiles1GridView.Columns("IsValid"))
                    If Not String.IsNullOrEmpty(cellValue) Then
                        If cellValue = "2" Then
                            e.Appearance.BackColor = Color.Salmon
                            e.Appearance.BackColor2 = Color.SeaShell
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message + vbCrLf + ex.StackTrace, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub
    ''' <summary>
    ''' Shared by the XML, processed and error path editors. The picked folder goes into whichever
    ''' editor raised the click, and a cancelled dialog leaves that editor's text unchanged.
    ''' </summary>
    Private Sub ImportXmlPathButtonEdit_ButtonClick(sender As Object, e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs) Handles ImportXmlPathButtonEdit.ButtonClick, ImportProcesedPathButtonEdit.ButtonClick, ImportErrorPathButtonEdit.ButtonClick
        Try
            If FolderBrowserDialog1.ShowDialog() = DialogResult.OK AndAlso Not String.IsNullOrEmpty(FolderBrowserDialog1.SelectedPath) Then
                Dim bEditXMl As DevExpress.XtraEditors.ButtonEdit = TryCast(sender, DevExpress.XtraEditors.ButtonEdit)
                bEditXMl.Text = FolderBrowserDialog1.SelectedPath
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message + vbCrLf + ex.StackTrace, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub
    ''' <summary>
    ''' Changing the branch clears the grid, switches the XML folder to the branch's ImportFilePath
    ''' and imports that folder straight away.
    ''' </summary>
    Private Sub SucursalLookUpEdit_EditValueChanged(sender As Object, e As EventArgs) Handles SucursalLookUpEdit.EditValueChanged
        If bEnableEvents Then
            bEnableEvents = False
            Try
                SetProgramMessage("Cargamos la configuración de la sucursal a importar...")
                ' Only numeric selections are used. NUM_DOC is the value member that
                ' LoadImportOptions sets on the lookup.
                If SucursalLookUpEdit.EditValue IsNot Nothing AndAlso IsNumeric(SucursalLookUpEdit.EditValue) Then
                    Dim NUM_DOC As Integer = CInt(SucursalLookUpEdit.EditValue)
                    Dim dtSuc As DataTable = SucursalLookUpEdit.Properties.DataSource
                    If dtSuc IsNot Nothing AndAlso dtSuc.Rows.Count > 0 Then

                        If dtSuc.Columns.Contains("ImportFilePath") Then
                            ' Filter text such as "NUM_DOC = 7" selects the branch row, and only
                            ' the first match is used.
                            Dim SucursalRow As DataRow() = dtSuc.Select(String.Format("NUM_DOC = {0}", NUM_DOC), "", DataViewRowState.CurrentRows)
                            If SucursalRow IsNot Nothing AndAlso SucursalRow.Length > 0 Then
                                ImportXmlPathButtonEdit.EditValue = SucursalRow(0).Item("ImportFilePath").ToString
                                Dim dt As DataTable = ValidatedFilesGridControl.DataSource
                                ' Clears earlier rows and sets the default of the Sucursal column,
                                ' which cargaSourceTable copies into every row created for this
                                ' branch's files.
                                dt.Clear()
                                dt.Columns("Sucursal").DefaultValue = NUM_DOC
                                GetDirectoryFiles(ImportXmlPathButtonEdit.EditValue, True)
                            End If
                        Else
                            MessageBox.Show("Esta opcion no funcionará correctamente si no crea y configura el campo [ImportFilePath] del book [aud_sucursal]")
                            ' Exit Sub still runs the Finally block, so events are re-enabled and
                            ' the cursor is reset.
                            Exit Sub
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
    ''' <summary>
    ''' Every column is created by name only, so each column holds strings. Typed values written
    ''' into rows are stored as text and converted back by CreategMaestraObject and Import. Lookups
    ''' such as "UUID" for the "uuid" column work because DataTable matches column names
    ''' case-insensitively when only one column fits.
    ''' </summary>
    Private Function CreateSourceTable() As DataTable
        Dim Result As DataTable = New DataTable
        For Each Schema As String In New String() {"FechaFacturacion", "FechaTimbrado", "IsValid", "Origen", "uuid", "Serie", "RFCEmisor", "RFCReceptor",
                                                  "RazonSocialEmisor", "RazonSocialReceptor", "Subtotal", "FullFileName",
                                                  "Iva", "Total", "XML", "Folio", "TipoComprobante",
                                                  "ResultMessage", "FileName", "IdBitacora", "Anio", "Mes",
                                                  "Moneda", "TipoCambio", "Sucursal", "Version", "FormaDePago",
                                                  "MetodoDePago", "TipoNomina", "ClaveNomina", "PeriocidadPago", "Cancelado"}
            Dim Col As New DataColumn(Schema)
            Result.Columns.Add(Col)
        Next
        Return Result
    End Function
    ''' <summary>
    ''' Parses one text file into master records, turns each record into a grid row, appends the
    ''' rows and returns the whole grid table. A caller that wants only this file's rows must note
    ''' the row count beforehand, as GetDirectoryFiles does.
    ''' </summary>
    Public Function ImportDocument(GeneralConfigInfo As CLS_GeneralConfigInfo, FilePath As String, ProcessedPath As String, ErrorPath As String, ByRef BitacoraInfo As CLS_BitacoraInfo) As DataTable

        Dim DataRow() As DataRow = Nothing

        Dim TxtBAL As New LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.CLS_ImportTxtFileBAL
        Dim gMaestraLst As List(Of LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_gMaestraInfo) = New List(Of LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_gMaestraInfo)
        ' The parser receives both folders, which are empty strings when GetDirectoryFiles is
        ' called with MoveTXT False.
        gMaestraLst = TxtBAL.ImportTxtFile(FilePath, ProcessedPath, ErrorPath)

        'Mostramos quien será importado
        For Each gMaestraInfo As CLS_gMaestraInfo In gMaestraLst
            Dim rowImport As DataRow = Nothing
            ' Rows are built from m_DataSource and added to the grid's table. Both refer to the
            ' same table because every assignment sets them together.
            rowImport = cargaSourceTable(gMaestraInfo, m_DataSource, FilePath)
            TryCast(ValidatedFilesGridControl.DataSource, DataTable).Rows.Add(rowImport)
            ' DoEvents lets the grid repaint as rows arrive. Other UI events also run at this
            ' point, but handlers that check bEnableEvents ignore them while it is cleared.
            Application.DoEvents()
        Next

        Return TryCast(Me.ValidatedFilesGridControl.DataSource, DataTable)
    End Function
    ''' <summary>
    ''' Reads the general configuration, resets the grid table and makes sure the error and
    ''' processed folders exist. It then sets up either branch selection or the three XML folders.
    ''' </summary>
    Private Sub LoadImportOptions()
        generalConfigBAL = New CLS_GeneralConfigBAL
        m_GeneralConfigInfo = generalConfigBAL.GetGeneralConfig()
        m_DataSource = CreateSourceTable()
        Me.ValidatedFilesGridControl.DataSource = m_DataSource
        If m_GeneralConfigInfo IsNot Nothing Then
            With m_GeneralConfigInfo
                ' The folders are created up front so that later moves into them do not fail on a
                ' missing directory.
                If Not Directory.Exists(.ImportErrorPath) Then Directory.CreateDirectory(.ImportErrorPath)
                If Not Directory.Exists(.ImportProcesedPath) Then Directory.CreateDirectory(.ImportProcesedPath)
                ImportErrorPathButtonEdit.Text = .ImportErrorPath
                ImportProcesedPathButtonEdit.Text = .ImportProcesedPath
            End With
        End If

        Dim bookBal As New CLS_Book
        Dim dsSucursales As CLS_BookDataset = Nothing
        ' The branch list comes from the aud_sucursales book only when that book exists. A book
        ' with no rows counts as having no branches.
        If bookBal.ChkifBookExists("aud_sucursales") Then dsSucursales = New CLS_BookDataset("aud_sucursales", "")
        If dsSucursales IsNot Nothing AndAlso dsSucursales.HeaderTable.Rows.Count > 0 Then
            SucursalLookUpEdit.Properties.DataSource = dsSucursales.HeaderTable
            SucursalLookUpEdit.Properties.DisplayMember = "Nombre"
            SucursalLookUpEdit.Properties.ValueMember = "NUM_DOC"
            If Not dsSucursales.HeaderTable.Columns.Contains("ImportFilePath") Then
                MessageBox.Show("Para que la importación funcione por sucursal, deber crear y configurar el campo [ImportFilePath] en el book [Aud_Sucursales].")
            End If
            ' Enabling events before setting EditValue makes SucursalLookUpEdit_EditValueChanged
            ' run, which imports that branch's folder at once.
            If SucursalParam IsNot Nothing Then
                bEnableEvents = True
                SucursalLookUpEdit.EditValue = CDec(SucursalParam)
                End
            End If
        Else
            ' Without branches, the branch picker is hidden, RibbonPageGroup2 is shown, and the
            ' XML folders come from the comma-separated ImportXmlPath.
            SucursalLayoutControlItem.Visibility = DevExpress.XtraLayout.Utils.LayoutVisibility.Never
            RibbonPageGroup2.Visible = True
            If m_GeneralConfigInfo IsNot Nothing Then
                With m_GeneralConfigInfo
                    Dim importXMLPath As String = ""
                    Dim importXMLRecibidasPath As String = ""
                    Dim importXMLRecibosPath As String = ""
                    Try
                        ' The first entry is the main XML folder. A folder that does not exist is
                        ' rebased onto the drive of the current directory; for example,
                        ' D:\Facturas becomes C:\Facturas when the program runs from drive C. A
                        ' missing entry throws, the exception is swallowed, and the editor is left
                        ' empty.
                        importXMLPath = m_GeneralConfigInfo.ImportXmlPath.Split(CChar(","))(0)
                        If Not Directory.Exists(importXMLPath) Then
                            Dim strTipoUnidad As String = importXMLPath.Substring(System.IO.Path.GetPathRoot(importXMLPath).Length)
                            Dim unidadRaizBitacora As String = System.IO.Path.GetPathRoot(Environment.CurrentDirectory)
                            importXMLPath = unidadRaizBitacora & strTipoUnidad
                        End If
                    Catch ex As Exception

                    End Try
                    Try
                        ' The second entry is handled the same way. With fewer than two entries,
                        ' this editor stays empty.
                        importXMLRecibidasPath = m_GeneralConfigInfo.ImportXmlPath.Split(CChar(","))(1)
                        If Not Directory.Exists(importXMLRecibidasPath) Then
                            Dim strTipoUnidad As String = importXMLRecibidasPath.Substring(System.IO.Path.GetPathRoot(importXMLRecibidasPath).Length)
                            Dim unidadRaizBitacora As String = System.IO.Path.GetPathRoot(Environment.CurrentDirectory)
                            importXMLRecibidasPath = unidadRaizBitacora & strTipoUnidad
                        End If
                    Catch ex As Exception

                    End Try
                    Try
                        ' The third entry follows the same rules. With fewer than three entries,
                        ' this editor stays empty.
                        importXMLRecibosPath = m_GeneralConfigInfo.ImportXmlPath.Split(CChar(","))(2)
                        If Not Directory.Exists(importXMLRecibosPath) Then
                            Dim strTipoUnidad As String = importXMLRecibosPath.Substring(System.IO.Path.GetPathRoot(importXMLRecibosPath).Length)
                            Dim unidadRaizBitacora As String = System.IO.Path.GetPathRoot(Environment.CurrentDirectory)
                            importXMLRecibosPath = unidadRaizBitacora & strTipoUnidad
                        End If
                    Catch ex As Exception

                    End Try

                    ImportXmlPathButtonEdit.Text = importXMLPath
                    ImportXMLRecibidasEdit.Text = importXMLRecibidasPath
                    ImportXMLRecibosEdit.Text = importXMLRecibosPath
                End With
            End If
        End If
    End Sub
    ''' <summary>
    ''' Imports every .txt file under Directory, including subfolders, that passes the date filter.
    ''' Each file is parsed by ImportDocument, and only the rows it added are sent to
    ''' ImportComprobante. Errors are rethrown with their stack text in the message so the calling
    ''' handler shows them.
    ''' </summary>
    Private Sub GetDirectoryFiles(Directory As String, MoveTXT As Boolean)
        Try

            SetProgramMessage("Obteniendo información del directorio...")

            Dim dirInfo As DirectoryInfo = New DirectoryInfo(Directory)
            Dim xFiles As FileInfo() = dirInfo.GetFiles("*.txt", SearchOption.AllDirectories)
            ' With MoveTXT False both folders become empty strings; each call in this form passes
            ' True.
            Dim ErrorPath As String = CType(IIf(MoveTXT, ImportErrorPathButtonEdit.Text, String.Empty), String)
            Dim ProcessedPath As String = CType(IIf(MoveTXT, ImportProcesedPathButtonEdit.Text, String.Empty), String)


            'Obtenemos los datos generales
            Dim generalConfig As New CLS_GeneralConfigBAL
            SetProgramMessage("Obteniendo información de la configuración general...")
            Dim generalConfigInfo As CLS_GeneralConfigInfo

            ' The configuration is read fresh for each scan and handed to ImportDocument.
            generalConfigInfo = generalConfig.GetGeneralConfig

            SplashScreenManager2.ShowWaitForm()
            SplashScreenManager2.SetWaitFormCaption("Obteniendo informacion del  comprobante")
            Application.DoEvents()
            Dim RowIndex As Integer = 1

            SetProgramMessage("Inicia el ciclo entre los documentos...")

            For Each xFile As FileInfo In xFiles

                ' Filters on file creation time. A file is skipped when it was created before the
                ' start date or after the end date, and each bound applies only when its editor is
                ' not empty, so with both editors empty every file passes.
                If Not FiniTextEdit.EditValue Is Nothing AndAlso FiniTextEdit.EditValue <> "" AndAlso Not FfinTextEdit.EditValue Is Nothing AndAlso FfinTextEdit.EditValue <> "" AndAlso (xFile.CreationTime < FiniTextEdit.DateTime Or xFile.CreationTime > FfinTextEdit.DateTime) Then
                    Continue For
                Else
                    If Not FiniTextEdit.EditValue Is Nothing AndAlso FiniTextEdit.EditValue <> "" AndAlso xFile.CreationTime < FiniTextEdit.DateTime Then
                        Continue For
                    End If
                    If Not FfinTextEdit.EditValue Is Nothing AndAlso FfinTextEdit.EditValue <> "" AndAlso xFile.CreationTime > FfinTextEdit.DateTime Then
                        Continue For
                    End If
                End If
                SplashScreenManager2.SetWaitFormDescription(String.Format("{0} de {1} Arhivos", RowIndex, xFiles.Count))
                Dim BitacoraInfo As CLS_BitacoraInfo = Nothing
                ' Row count before parsing. ImportDocument appends to the same table, so the
                ' positions from FirstNewRow to the end are this file's rows. For example, with 4
                ' rows present and a file adding 3, positions 4 to 6 are imported.
                Dim FirstNewRow As Integer = TryCast(ValidatedFilesGridControl.DataSource, DataTable).Rows.Count
                Dim dtRows As DataTable = ImportDocument(generalConfigInfo, xFile.FullName, ProcessedPath, ErrorPath, BitacoraInfo)
                Dim RowsIndex As Integer = 0
                For RowPos As Integer = FirstNewRow To dtRows.Rows.Count - 1
                    Dim Row As DataRow = dtRows.Rows(RowPos)
                    SplashScreenManager2.SetWaitFormDescription(String.Format("{0} de {1} Comprobantes", RowsIndex, dtRows.Rows.Count))
                    ' RowIndex counts files rather than records, so Import focuses the grid row at
                    ' the file's position.
                    ImportComprobante(Row, RowIndex, BitacoraInfo, ProcessedPath, ErrorPath)
                    RowsIndex = RowsIndex + 1
                Next

                ValidateFiles1GridView.FocusedRowHandle = RowIndex - 1
                RowIndex = RowIndex + 1

                Application.DoEvents()
            Next


        Catch ex As Exception
            ' Wrapping keeps the original stack text inside the message. The calling handlers show
            ' that message together with the new exception's own trace.
            Throw New Exception(String.Format("{0}: {1}{2}", ex.Message, vbCrLf, ex.StackTrace))
        Finally
            SetProgramMessage("")
            If SplashScreenManager2.IsSplashFormVisible Then SplashScreenManager2.CloseWaitForm()
        End Try
    End Sub
    ''' <summary>
    ''' Decides which database receives the record by matching its issuer and receiver RFCs against
    ''' the company connection list, and runs Import once for each target.
    ''' </summary>
    Private Sub ImportComprobante(Row As DataRow, Counter As Integer, BitacoraInfo As CLS_BitacoraInfo, ProcessedPath As String, ErrorPath As String)
        Dim SystemConnectionString As String = CONFIG.SystemConnectionString
        ' The passed log entry is replaced by a new one, so every record gets its own entry. The
        ' caller's variable is unchanged because the parameter is ByVal.
        BitacoraInfo = New CLS_BitacoraInfo
        Dim comConBAL As New CLS_ComConBAL
        Dim lstComCon As New List(Of CLS_CompConInfo)
        Dim StringConEmisor As String = ""
        Dim StringConReceptor As String = ""
        lstComCon = comConBAL.GetEntityObjects()
        ' The whole list is scanned without stopping, so if several entries share an RFC, the last
        ' one wins.
        For Each comConI As CLS_CompConInfo In lstComCon
            If comConI.RFC = Row("RFCEmisor") Then
                StringConEmisor = comConI.Conn
            End If
            If comConI.RFC = Row("RFCReceptor") Then
                StringConReceptor = comConI.Conn
            End If
        Next

        ' If neither RFC has its own company connection, the record goes to the current database.
        ' If the issuer and the receiver both match different databases, the record is imported
        ' twice, once into each database.
        If StringConEmisor = "" AndAlso StringConReceptor = "" Then
            Import(Row, Counter, BitacoraInfo, ProcessedPath, ErrorPath)
        End If
        Try
            If StringConEmisor <> "" Then
                ' The connection string is shared state. It is switched before each Import and put
                ' back below to the value read on entry, even when an import fails.
                CONFIG.SystemConnectionString = StringConEmisor
                Import(Row, Counter, BitacoraInfo, ProcessedPath, ErrorPath)
            End If
            ' This is skipped when both RFCs map to the same connection, so the record is not
            ' imported twice into one database.
            If StringConReceptor <> "" AndAlso StringConReceptor <> StringConEmisor Then
                CONFIG.SystemConnectionString = StringConReceptor
                Import(Row, Counter, BitacoraInfo, ProcessedPath, ErrorPath)
            End If
        Finally
            CONFIG.SystemConnectionString = SystemConnectionString
        End Try
    End Sub

    ''' <summary>
    ''' Writes one grid row into the database behind CONFIG.SystemConnectionString. If the UUID
    ''' already has a voucher, the row is reported as existing or only gets its cancelled flag
    ''' raised. Otherwise the master record is reused or created and the voucher is saved, provided
    ''' the current company is the issuer or the receiver. Every outcome lands in ResultMessage and
    ''' in the log entry.
    ''' </summary>
    Private Sub Import(Row As DataRow, Counter As Integer, BitacoraInfo As CLS_BitacoraInfo, ProcessedPath As String, ErrorPath As String)

        Dim gMaestraBAL As New CLS_gMaestraBAL
        ''Crear objeto comprobante
        Dim ComprobanteInfo As CLS_gComprobanteInfo = Nothing
        Dim ComprobanteBal As New CLS_gComprobanteBAL
        ''Manager de Bitacora
        Dim BitacoraBal As New CLS_BitacoraBAL
        ''Crear objeto Traslado
        Dim TrasladoBal As New CLS_gTrasladosBAL
        ''Crear objeto Retenciones
        Dim RetencionesBal As New CLS_gRetencionesBAL
        Dim IoXMLBal As New CLS_IoXMLBAL
        ' The folders always come from the editors, whatever the caller passed.
        ErrorPath = ImportErrorPathButtonEdit.Text
        ProcessedPath = ImportProcesedPathButtonEdit.Text
        ' Integer = Nothing gives 0, which means no master record was found.
        Dim gMaestraId As Integer = Nothing
        Try
            System.Windows.Forms.Application.DoEvents()
            Dim gMaestraInfo As CLS_gMaestraInfo = gMaestraBAL.GetEntityObjectsByUUID(Row("UUID"))
            If gMaestraInfo Is Nothing Then
                ' A new master record is built from the row but not yet saved. It is saved below
                ' only if the voucher gets created.
                gMaestraInfo = CreategMaestraObject(Row)
            Else
                gMaestraId = gMaestraInfo.ID
                ComprobanteInfo = ComprobanteBal.GetEntityObject(gMaestraId)
            End If
            If ComprobanteInfo Is Nothing Then
                ' The company is read through the connection that ImportComprobante may have
                ' switched, so the RFC check runs against the database being written. When that
                ' read returns nothing, the company loaded at form start is used instead.
                Dim CompaniaActual As CLS_CompaniaInfo = New CLS_CompaniaBAL With {.ConnectionString = CONFIG.SystemConnectionString}.GetCompaniaInfo()
                If CompaniaActual Is Nothing Then CompaniaActual = CompanyInfo
                If CompaniaActual.Rfc = Row("RFCEmisor") OrElse CompaniaActual.Rfc = Row("RFCReceptor") Then
                    ComprobanteInfo = New CLS_gComprobanteInfo
                    With ComprobanteInfo
                        .CondicionesDePago = ""
                        .Descuento = 0
                        .EmisorCalle = ""
                        .EmisorCodigoPostal = ""
                        .EmisorColonia = ""
                        .EmisorEstado = ""
                        .EmisorMunicipio = ""
                        .EmisorNoExterior = ""
                        .EmisorPais = ""
                        .EmisorRazonSocial = Row("RazonSocialEmisor")
                        .EmisorRFC = Row("RFCEmisor")
                        .InvoiceDate = Row("FechaFacturacion")
                        .FechaTimbrado = Row("FechaTimbrado")
                        .Folio = Row("Folio")
                        .FormaDePago = Row("FormaDePago")
                        ' If() evaluates only the branch it picks. The master record, with its
                        ' source file name, is therefore saved only when no existing ID was found,
                        ' and the voucher takes the ID that Save returns.
                        .IdgMaestra = If(gMaestraId > 0, gMaestraId, gMaestraBAL.Save(gMaestraInfo, CType(Row("FullFileName"), String), Nothing))
                        .NoCertificadoSAT = ""
                        .ReceptorCalle = ""
                        .ReceptorCodigoPostal = ""
                        .ReceptorColonia = ""
                        .ReceptorEstado = ""
                        .ReceptorMunicipio = ""
                        .ReceptorNoExterior = ""
                        .ReceptorPais = ""
                        .ReceptorRazonSocial = Row("RazonSocialReceptor")
                        .ReceptorRFC = Row("RFCReceptor")
                        .SelloCFD = ""
                        .SelloSAT = ""
                        .Serie = Row("Serie")
                        .Subtotal = Row("Subtotal")
                        .Total = Row("Total")
                        .UUID = Row("UUID").ToString.ToUpper
                    End With
                    ComprobanteBal.SaveLayout(ComprobanteInfo)
                    Row("ResultMessage") = "Importado ok"
                    BitacoraInfo.IdgMaestra = ComprobanteInfo.IdgMaestra
                    BitacoraInfo.Message = Row("ResultMessage")
                Else
                    ' Records for another company are rejected and marked 2 for the highlighted
                    ' row style, and their file is moved from the processed folder to the error
                    ' folder.
                    Row("ResultMessage") = "El comprobante no fue emitido por ni para esta empresa"
                    Row("IsValid") = 2
                    BitacoraInfo.IdgMaestra = gMaestraId
                    BitacoraInfo.Message = Row("ResultMessage")
                    MoverArchivoExcepcion(ProcessedPath, ErrorPath, Row("FileName"))
                End If


            Else
                ' Reached when the UUID already has a voucher. The only change made is raising the
                ' cancelled status, when the stored record is not cancelled and the row says it
                ' is. The row's Cancelado column holds text, which is converted to Boolean here.
                If Not gMaestraInfo.Cancelado And Row("Cancelado") Then
                    gMaestraBAL.UpdateStatus(gMaestraId, Row("Cancelado"))
                    Row("ResultMessage") = String.Format("Se actualizo el proceso {0}-{1}", Row("Serie"), Row("Folio"))
                Else
                    Row("ResultMessage") = String.Format("Ya existe el comprobante {0}-{1}", Row("Serie"), Row("Folio"))
                End If
                ' Either way the row counts as not imported, and its file is moved to the error
                ' folder.
                Row("IsValid") = 2
                BitacoraInfo.IdgMaestra = gMaestraId
                BitacoraInfo.Message = Row("ResultMessage")
                MoverArchivoExcepcion(ProcessedPath, ErrorPath, Row("FileName"))
            End If
        Catch ex As Exception
            ' A failure keeps the exception message on the row, and no file is moved.
            Row("ResultMessage") = ex.Message
            Row("IsValid") = 2
            BitacoraInfo.Message = Row("ResultMessage")
        Finally
            System.Windows.Forms.Application.DoEvents()
            ValidateFiles1GridView.FocusedRowHandle = Counter - 1
            ' The log entry is saved for every outcome, including failures. Its IdgMaestra is set
            ' only on the branches above that assign it.
            BitacoraBal.Save(BitacoraInfo)
        End Try
    End Sub
    ''' <summary>
    ''' Turns a parsed master record into a new row of DT that is not yet attached; the caller adds
    ''' it. Anio and Mes come from the stamping date when TipoFecha is "Fecha de Timbrado" and from
    ''' the invoice date otherwise, so a stamping date in month 3 gives Mes "Marzo". With no general
    ''' configuration, Anio is 0 and Mes is empty.
    ''' </summary>
    Private Function cargaSourceTable(gMaestra As CLS_gMaestraInfo, DT As DataTable, FilePath As String) As DataRow
        Dim dRow As DataRow = DT.NewRow
        Dim dFileInfo As New IO.FileInfo(FilePath)
        Dim sFileName As String = dFileInfo.Name
        Dim sAnio As Integer
        Dim sMes As String = ""
        Dim GeneralConfigInfo As CLS_GeneralConfigInfo
        Dim cfgBal As New CLS_GeneralConfigDAL
        ' The configuration is read again for every row.
        GeneralConfigInfo = cfgBal.GetEntityObjects()
        If Not GeneralConfigInfo Is Nothing Then
            If GeneralConfigInfo.TipoFecha = "Fecha de Timbrado" Then
                sAnio = gMaestra.FechaTimbrado.Year
                sMes = MesEsp(gMaestra.FechaTimbrado.Month)
            Else
                sAnio = gMaestra.FechaFacturacion.Year
                sMes = MesEsp(gMaestra.FechaFacturacion.Month)
            End If
        End If

        With gMaestra
            dRow("FechaFacturacion") = .FechaFacturacion
            dRow("FechaTimbrado") = .FechaTimbrado
            ' IsValid becomes "1" or "0" here, and Import later writes 2 for the rows it rejects.
            dRow("IsValid") = IIf(.IsValid, "1", "0")
            dRow("Origen") = .Origen
            ' UUID and voucher type are stored in upper case, so the single-letter codes in
            ' CreategMaestraObject, such as "I", match even when the parser gave "i".
            dRow("uuid") = .uuid.ToUpper
            dRow("Serie") = .Serie
            dRow("RFCEmisor") = .RFCEmisor
            dRow("RFCReceptor") = .RFCReceptor
            dRow("RazonSocialEmisor") = .RazonSocialEmisor
            dRow("RazonSocialReceptor") = .RazonSocialReceptor
            dRow("Subtotal") = .Subtotal
            dRow("FullFileName") = FilePath
            dRow("Iva") = .Iva
            dRow("Total") = .Total
            dRow("XML") = ""
            dRow("Folio") = .Folio
            dRow("TipoComprobante") = .TipoComprobante.ToUpper
            dRow("ResultMessage") = ""
            dRow("FileName") = sFileName
            dRow("IdBitacora") = ""
            dRow("Anio") = sAnio
            dRow("Mes") = sMes
            dRow("Moneda") = .Moneda
            dRow("TipoCambio") = .TipoDeCambio
            ' A DataColumn default is DBNull until SucursalLookUpEdit_EditValueChanged sets a
            ' branch number, so rows outside branch imports get an empty Sucursal.
            dRow("Sucursal") = If(IsDBNull(DT.Columns("Sucursal").DefaultValue), "", DT.Columns("Sucursal").DefaultValue)
            dRow("Version") = .Version
            dRow("FormaDePago") = .FormaDePago
            dRow("MetodoDePago") = .MetodoDePago
            dRow("TipoNomina") = .TipoNomina
            dRow("ClaveNomina") = .ClaveNomina
            dRow("PeriocidadPago") = .PeriodicidadPago
            dRow("Cancelado") = .Cancelado
        End With
        Return dRow
    End Function

    ''' <summary>
    ''' Rebuilds a master record from a grid row, normalising the origin and voucher type and
    ''' choosing a fallback grouping. It returns Nothing for a Nothing row, and any conversion error
    ''' from the string columns reaches Import, which records it on the row.
    ''' </summary>
    Public Shared Function CreategMaestraObject(ByVal Row As DataRow) As CLS_gMaestraInfo
        Try
            If Row IsNot Nothing Then

                Dim gMaestraInfo As New CLS_gMaestraInfo
                Dim agrupacionBal As New CLS_AgrupacionesBAL
                Dim TotaldeConceptos As Decimal = 0
                With gMaestraInfo
                    .FechaTimbrado = Row("FechaTimbrado")
                    .Folio = If(Row("Folio") IsNot System.DBNull.Value, Row("Folio").ToString.Trim, "")
                    .FechaFacturacion = Row("FechaFacturacion")
                    .Iva = Row("Iva")

                    ' The origin match is case-insensitive after ToLower, so "CLIENTE" and
                    ' "clientes" both become "Clientes". Any other value leaves Origen as the new
                    ' object had it.
                    Dim _Origen As String = Row("Origen").ToString.ToLower
                    Dim Agrupacion As CLS_AgrupacionesInfo = Nothing
                    Select Case _Origen
                        Case "cliente", "clientes"
                            .Origen = "Clientes"
                        Case "proveedor", "proveedores"
                            .Origen = "Proveedores"
                        Case "pagos"
                            .Origen = "Pagos"
                        Case "recibonomina"
                            .Origen = "Recibos de Nómina"
                    End Select
                    .RazonSocialEmisor = Row("RazonSocialEmisor").ToString.Trim
                    .RazonSocialReceptor = Row("RazonSocialReceptor").ToString.Trim
                    .RFCEmisor = Row("RFCEmisor").ToString.Trim
                    .RFCReceptor = Row("RFCReceptor").ToString.Trim
                    .Serie = If(Row("Serie") IsNot System.DBNull.Value, Row("Serie").ToString, "")
                    .Subtotal = Row("Subtotal")
                    .Total = Row("Total")
                    .uuid = Row("uuid").ToString.ToUpper
                    .XML = Row("XML").ToString
                    .VersionCFDI = Row("Version").ToString
                    .ClaveNomina = Row("ClaveNomina")
                    .TipoNomina = Row("TipoNomina")
                    ' Single-letter codes map to lower-case names, and anything else, such as a
                    ' full word, is only lower-cased.
                    Select Case Trim(CType(Row("TipoComprobante"), String))
                        Case "I"
                            .TipoComprobante = "ingreso"
                        Case "E"
                            .TipoComprobante = "egreso"
                        Case "T"
                            .TipoComprobante = "traslado"
                        Case "N"
                            .TipoComprobante = "nomina"
                        Case "P"
                            .TipoComprobante = "pago"
                        Case Else
                            .TipoComprobante = Row("TipoComprobante").ToString.ToLower
                    End Select
                    .Año = Row("Anio")
                    .Mes = Row("Mes")
                    .Moneda = Row("Moneda").ToString.Trim
                    ' The exchange rate is set only when its text is numeric. DBNull or
                    ' non-numeric text leaves the rate as the new object had it.
                    If IsNumeric(Row("TipoCambio")) Then .TipoDeCambio = IIf(IsDBNull(Row("TipoCambio")), 0, Row("TipoCambio"))
                    .Informacion = "No se ha validado este documento."
                    ' The grouping lookup falls back in order: first the exact origin and type,
                    ' then "egreso" for payroll rows ("N"), then "ingreso" for every type. If none
                    ' is found, AgrupacionId is left unset.
                    Agrupacion = agrupacionBal.GetAgrupacionSinClasificar(.Origen, .TipoComprobante)
                    If Trim(CType(Row("TipoComprobante"), String)) = "N" Then
                        If Agrupacion Is Nothing Then
                            'BUSCAMOS LA AGRUPACION DE EGRESOS:
                            Agrupacion = agrupacionBal.GetAgrupacionSinClasificar(.Origen, "egreso")
                        End If
                    End If
                    If Agrupacion Is Nothing Then
                        Agrupacion = agrupacionBal.GetAgrupacionSinClasificar(.Origen, "ingreso")
                    End If
                    If Agrupacion IsNot Nothing Then
                        .AgrupacionId = Agrupacion.Id
                    End If
                    .FormaDePago = Row("FormaDePago")
                    .MetodoDePago = Row("MetodoDePago")
                    .Cancelado = Row("Cancelado")
                End With
                Return gMaestraInfo
            End If
        Catch ex As Exception
            Throw ex
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Maps month numbers 1 to 12 to Spanish month names, and any other number gives an empty
    ''' string.
    ''' </summary>
    Public Function MesEsp(Op As Integer) As String
        Dim product As String = ""
        Select Case Op
            Case 1
                product = "Enero"
            Case 2
                product = "Febrero"
            Case 3
                product = "Marzo"
            Case 4
                product = "Abril"
            Case 5
                product = "Mayo"
            Case 6
                product = "Junio"
            Case 7
                product = "Julio"
            Case 8
                product = "Agosto"
            Case 9
                product = "Septiembre"
            Case 10
                product = "Octubre"
            Case 11
                product = "Noviembre"
            Case 12
                product = "Diciembre"
        End Select
        Return product
    End Function
    ''' <summary>
    ''' Moves a rejected file from the processed folder's month subfolder to the error folder's
    ''' month subfolder. The subfolder name is an underscore followed by the four-digit year and
    ''' two-digit month of the current time, not of the record.
    ''' </summary>
    Public Sub MoverArchivoExcepcion(ProcessedPath As String, ErrorPath As String, FileName As String)
        Dim sProcessedPath As String
        Dim sErrorPath As String
        'Movemos el archivo fuente
        ProcessedPath = ProcessedPath + String.Format("\{0}", Format(Now, "_yyyyMM"))
        ErrorPath = ErrorPath + String.Format("\{0}", Format(Now, "_yyyyMM"))

        ' Only the error subfolder is created when missing. A file absent from the processed
        ' subfolder is simply not moved.
        If Not Directory.Exists(ErrorPath) Then
            Directory.CreateDirectory(ErrorPath)
        End If
        sProcessedPath = Path.Combine(ProcessedPath, FileName)
        sErrorPath = Path.Combine(ErrorPath, FileName)
        If File.Exists(sProcessedPath) Then
            ' An existing file with the same name in the error subfolder is deleted first, so
            ' File.Move does not throw.
            If System.IO.File.Exists(sErrorPath) Then System.IO.File.Delete(sErrorPath)
            File.Move(sProcessedPath, sErrorPath)
        End If
    End Sub

    ''' <summary>
    ''' Same folder-picking pattern as the other path editors, here for ImportXMLRecibidasEdit; a
    ''' cancelled dialog leaves its text unchanged.
    ''' </summary>
    Private Sub ImportXMLRecibidasEdit_ButtonClick(sender As Object, e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs) Handles ImportXMLRecibidasEdit.ButtonClick

        Try
            If FolderBrowserDialog1.ShowDialog() = DialogResult.OK AndAlso Not String.IsNullOrEmpty(FolderBrowserDialog1.SelectedPath) Then
                Dim bEditXMl As DevExpress.XtraEditors.ButtonEdit = TryCast(sender, DevExpress.XtraEditors.ButtonEdit)
                bEditXMl.Text = FolderBrowserDialog1.SelectedPath
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message + vbCrLf + ex.StackTrace, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

    ''' <summary>
    ''' Same folder-picking pattern for ImportXMLRecibosEdit, which SearchBarButtonItem scans only
    ''' when its text differs from both other folders.
    ''' </summary>
    Private Sub ImportXMLRecibosEdit_ButtonClick(sender As Object, e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs) Handles ImportXMLRecibosEdit.ButtonClick
        Try
            If FolderBrowserDialog1.ShowDialog() = DialogResult.OK AndAlso Not String.IsNullOrEmpty(FolderBrowserDialog1.SelectedPath) Then
                Dim bEditXMl As DevExpress.XtraEditors.ButtonEdit = TryCast(sender, DevExpress.XtraEditors.ButtonEdit)
                bEditXMl.Text = FolderBrowserDialog1.SelectedPath
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message + vbCrLf + ex.StackTrace, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub
End Class
End Namespace
