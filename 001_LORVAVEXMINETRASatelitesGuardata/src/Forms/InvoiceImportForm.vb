' Turns tab-delimited invoice text files into master, invoice and tax records in the database,
' showing each parsed voucher as a grid row while it goes. On load the form checks that a company
' is configured, reads the general import settings, and picks one of two modes: a branch selector
' that supplies a folder, or up to three configured folders. The button and branch handlers reset
' or extend the grid table, then call GetDirectoryFiles or ImportDocument. Those fill rows through
' cargaSourceTable and pass each new row to ImportComprobante, which switches the global
' connection to the emitter's or receiver's company database around Import. The bEnableEvents flag
' is cleared while a handler runs, so control changes made during the work do not start another
' handler.
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.EVRERA.DefinitionLayer
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects
Imports System.Globalization

Namespace Forms
Public Class InvoiceImportForm
    ''' <summary>
    ''' Grid table built by CreateSourceTable. The handlers recreate and rebind it before a fresh
    ''' run. ImportDocument builds rows from it and appends them to the grid's current DataSource,
    ''' so both refer to the same table.
    ''' </summary>
    Private m_DataSource As DataTable = Nothing
    Private m_GeneralConfigBAL As CLS_GeneralConfigBAL
    ''' <summary>
    ''' Loaded once in LoadImportOptions and handed to ImportDocument by the TXT button. It stays
    ''' Nothing when no general configuration exists, and then the folder edits are left empty.
    ''' </summary>
    Private m_GeneralConfigInfo As CLS_GeneralConfigInfo
    Dim CompanyBAL As New CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL
    ''' <summary>
    ''' Filled on load. Import falls back to it when no company can be read under the connection
    ''' currently in effect.
    ''' </summary>
    Dim CompanyInfo As New CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_CompaniaInfo
    Private m_ConnectionString As String

#Region "Constructor"

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub
#End Region

    ''' <summary>
    ''' Read by LoadImportOptions, which converts it with CDec and assigns it to the branch lookup.
    ''' It must therefore hold a numeric text, or loading reports a conversion error.
    ''' </summary>
    Public Property SucursalParam As String

    Public Property ConnectionString As String
        Get
            Return m_ConnectionString
        End Get
        Set(value As String)
            m_ConnectionString = value
        End Set
    End Property


    Private Sub xSYSALIX110013_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        ' Import and CreategMaestraObject turn the grid's string cells back into dates and numbers
        ' with CDate and CDbl, which use the thread culture. Setting it here keeps those round
        ' trips consistent with the text written into the rows.
        System.Threading.Thread.CurrentThread.CurrentCulture = New CultureInfo("es-MX")

        Try
            ' Returns Nothing when no company record exists. The form cannot check invoice RFCs
            ' without one.
            CompanyInfo = CompanyBAL.GetCompaniaInfo

            If CompanyInfo Is Nothing Then
                Dim ds As DialogResult = MessageBox.Show(String.Format("Configure los datos de la compañia antes de continuar.{0}¿Abrir configuración?", vbCrLf), "", MessageBoxButtons.YesNo, MessageBoxIcon.Information)

                If ds = Windows.Forms.DialogResult.Yes Then
                    Dim IdCOmp As Integer = 0

                    Dim BookInfo As New CoreFoundation.eBook.EntityObjects.CLS_BookInfo
                    Dim BookBAL As New CoreFoundation.eBook.BusinessLayer.CLS_Book
                    ' The company editor needs the book id, so the book is looked up by its name
                    ' first.
                    BookInfo = BookBAL.GetBook("eFact_CompanyInfo")

                    Using companyForm As New WinForms.eBook.xEBC110014
                        companyForm.BookId = BookInfo.Id
                        companyForm.ShowDialog()
                    End Using
                End If

                ' The form closes whether or not the editor was opened. The user must configure
                ' the company and then reopen the import.
                Me.Close()
                Me.Dispose()
                Return

            End If
        Catch ex As Exception
            ' A failure while reading the company only shows its message. Loading then continues
            ' with the import options.
            MessageBox.Show(ex.Message, "", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try

        ' Both flags are cleared while the options load. Any control change made during loading,
        ' such as setting the branch lookup, then finds bEnableEvents false and returns at once.
        ' The Finally block restores both flags.
        If bStart Then
            bStart = False
            If bEnableEvents Then
                bEnableEvents = False
                Cursor = Cursors.WaitCursor
                SetProgramMessage("Cargando módulo.")
                FormNameBarStaticItem.Caption = Me.Name

                Try
                    ' When SucursalParam is set, this call turns bEnableEvents back on itself, so
                    ' the branch handler runs while the form is still loading.
                    LoadImportOptions()

                Catch ex As Exception
                    MessageBox.Show(ex.Message & vbNewLine & ex.StackTrace, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Finally
                    bStart = True
                    bEnableEvents = True
                    SetProgramMessage()
                    Cursor = Cursors.Default
                End Try
            End If
        End If
    End Sub


    ''' <summary>
    ''' Imports one chosen text file. The file is parsed into grid rows, then each row is imported
    ''' in order with a 1-based counter that Import uses to move grid focus.
    ''' </summary>
    Private Sub ImportTXTBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles ImportTXTBarButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            SetProgramMessage("Iniciando proceso de importacion.")

            Try

                Dim TXTFilePath As String = WinForms.Common.Classes.CLS_FileAccess.PerformOpenFileDialog("Importacion de txt", "txt files (*.txt)|*.txt", ".txt")

                If Not String.IsNullOrWhiteSpace(TXTFilePath) Then

                    SplashScreenManager2.ShowWaitForm()
                    SplashScreenManager2.SetWaitFormCaption("Obteniendo información")
                    SplashScreenManager2.SetWaitFormDescription("Validando txt...")


                    ' A fresh table means the ImportDocument call below returns only this file's
                    ' rows. The loop therefore never imports rows left over from an earlier run.
                    m_DataSource = CreateSourceTable()
                    ValidatedFilesGridControl.DataSource = m_DataSource

                    Dim ErrorPath As String = ImportErrorPathButtonEdit.Text
                    Dim ProcessedPath As String = ImportProcesedPathButtonEdit.Text

                    ' Left as Nothing because ImportComprobante builds a new log record for every
                    ' row anyway.
                    Dim BitacoraInfo As CLS_BitacoraInfo = Nothing
                    Dim Counter As Integer = 1

                    Dim dt As DataTable = ImportDocument(m_GeneralConfigInfo, TXTFilePath, ProcessedPath, ErrorPath, BitacoraInfo)
                    For Each row As DataRow In dt.Rows

                        SplashScreenManager2.SetWaitFormCaption("Importando comprobantes")
                        ' For example, the third of ten parsed vouchers shows as "3 de 10".
                        SplashScreenManager2.SetWaitFormDescription(String.Format("{0} de {1}", Counter, dt.Rows.Count))

                        ImportComprobante(row, Counter, BitacoraInfo, ProcessedPath, ErrorPath)
                        Counter += 1
                    Next

                End If

            Catch ex As Exception
                ' An exception stops the loop. Rows already imported keep their saved records and
                ' their grid messages.
                MessageBox.Show(ex.Message & vbNewLine & ex.StackTrace, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Finally
                bEnableEvents = True
                Me.Cursor = Cursors.Default
                SetProgramMessage()

                ' The wait form is shown only after a file is chosen. This check avoids closing a
                ' form that was never opened when the dialog is cancelled.
                If SplashScreenManager2.IsSplashFormVisible Then
                    SplashScreenManager2.CloseWaitForm()
                End If
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Scans a folder the user picks, including its subfolders, into a newly bound empty grid
    ''' table.
    ''' </summary>
    Private Sub DirectoryBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles DirectoryBarButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            Try

                m_DataSource = CreateSourceTable()
                ValidatedFilesGridControl.DataSource = m_DataSource

                ' Returns an empty value when the user cancels, and then nothing is scanned.
                Dim XMLDirectory As String = WinForms.Common.Classes.CLS_Directory.SelectPath()

                If Not String.IsNullOrEmpty(XMLDirectory) Then
                    GetDirectoryFiles(XMLDirectory, True)
                End If

            Catch ex As Exception
                MessageBox.Show(ex.Message & vbNewLine & ex.StackTrace, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Finally
                bEnableEvents = True
                Me.Cursor = Cursors.Default
                ' GetDirectoryFiles closes its own wait form. This covers any case where the form
                ' is still open when the handler ends.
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
                ' TryCast yields Nothing when the grid is not bound to a DataTable. Reading Rows
                ' then throws, and the Catch block reports it.
                If (TryCast(ValidatedFilesGridControl.DataSource, DataTable)).Rows.Count > 0 Then

                    Dim ErrorPath As String = ImportErrorPathButtonEdit.Text
                    Dim ProcessedPath As String = ImportProcesedPathButtonEdit.Text
                    Dim BitacoraInfo As New CLS_BitacoraInfo

                    SplashScreenManager2.ShowWaitForm()
                    SplashScreenManager2.SetWaitFormCaption("Importando al sistema.")

                    Dim Counter As Integer = 1

                    For Each ROW As DataRow In (TryCast(ValidatedFilesGridControl.DataSource, DataTable)).Rows
                    Next
                End If
            Catch ex As Exception
                MessageBox.Show(ex.Message & vbNewLine & ex.StackTrace, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Finally
                bEnableEvents = True
                SetProgramMessage()

                If SplashScreenManager2.IsSplashFormVisible Then
                    SplashScreenManager2.CloseWaitForm()
                End If
            End Try
        End If
    End Sub


    ''' <summary>
    ''' Scans up to three configured folders into the current grid table without clearing it. The
    ''' second folder is skipped when it equals the first, and the third when it equals either, so
    ''' no folder is imported twice in one click. Missing folders are skipped silently.
    ''' </summary>
    Private Sub SearchBarButtonItem_ItemClick(sender As System.Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles SearchBarButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            Try
                If Not String.IsNullOrEmpty(ImportXmlPathButtonEdit.Text) Then
                    If IO.Directory.Exists(ImportXmlPathButtonEdit.Text) Then
                        GetDirectoryFiles(ImportXmlPathButtonEdit.Text, True)
                    End If
                End If

                If Not String.IsNullOrEmpty(ImportXMLRecibidasEdit.Text) AndAlso ImportXMLRecibidasEdit.Text <> ImportXmlPathButtonEdit.Text Then
                    If IO.Directory.Exists(ImportXMLRecibidasEdit.Text) Then
                        GetDirectoryFiles(ImportXMLRecibidasEdit.Text, True)
                    End If
                End If

                If Not String.IsNullOrEmpty(ImportXMLRecibosEdit.Text) AndAlso ImportXMLRecibosEdit.Text <> ImportXmlPathButtonEdit.Text AndAlso ImportXMLRecibosEdit.Text <> ImportXMLRecibidasEdit.Text Then
                    If IO.Directory.Exists(ImportXMLRecibosEdit.Text) Then
                        GetDirectoryFiles(ImportXMLRecibosEdit.Text, True)
                    End If
                End If
            Catch ex As Exception
                MessageBox.Show(ex.Message & vbNewLine & ex.StackTrace, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Finally
                bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

    Private Sub PreviewBarButtonItem_ItemClick(sender As System.Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles PreviewBarButtonItem.ItemClick
        ValidatedFilesGridControl.ShowPrintPreview()
    End Sub

    Private Sub ExcelBarButtonItem_ItemClick(sender As System.Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles ExcelBarButtonItem.ItemClick
        ' Exports the grid's current contents to an Excel file and opens it.
        WinForms.Common.Classes.CLS_Excel.ExportAndOpenExcelFile(ValidatedFilesGridControl)
    End Sub

    ''' <summary>
    ''' Paints rows whose IsValid cell is "2", the mark Import sets for rejected, duplicate or
    ''' failed vouchers. Rows marked "1" or "0" by cargaSourceTable keep the default look. Negative
    ''' row handles, which the grid uses for rows that are not data rows, are skipped.
    ''' </summary>
    Private Sub RowStryle(ByVal sender As Object, ByVal e As DevExpress.XtraGrid.Views.Grid.RowStyleEventArgs) Handles ValidateFiles1GridView.RowStyle
        Try
            If e.RowHandle >= 0 Then
                If Not IsDBNull(ValidateFiles1GridView.GetRowCellValue(e.RowHandle, ValidateFiles1GridView.Columns("IsValid"))) Then
                    ' Columns created without a type hold strings. Import's integer 2 is therefore
                    ' stored, and read back here, as "2".
                    Dim Estatus As String = CStr(ValidateFiles1GridView.GetRowCellValue(e.RowHandle, ValidateFiles1GridView.Columns("IsValid")))

                    If Not String.IsNullOrEmpty(Estatus) AndAlso Estatus = "2" Then
                        e.Appearance.BackColor = Color.Salmon
                        e.Appearance.BackColor2 = Color.SeaShell
                    End If
                End If
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message & vbNewLine & ex.StackTrace, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub


    ''' <summary>
    ''' One handler serves three folder edits and writes the chosen folder into whichever edit
    ''' raised the event.
    ''' </summary>
    Private Sub ImportXmlPathButtonEdit_ButtonClick(sender As Object, e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs) Handles ImportProcesedPathButtonEdit.ButtonClick, ImportXmlPathButtonEdit.ButtonClick, ImportErrorPathButtonEdit.ButtonClick
        Try
            If FolderBrowserDialog1.ShowDialog() = DialogResult.OK AndAlso Not String.IsNullOrEmpty(FolderBrowserDialog1.SelectedPath) Then
                Dim oButonEdit As DevExpress.XtraEditors.ButtonEdit = TryCast(sender, DevExpress.XtraEditors.ButtonEdit)
                oButonEdit.Text = FolderBrowserDialog1.SelectedPath
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message & vbNewLine & ex.StackTrace, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

    ''' <summary>
    ''' Picking a branch finds that branch's ImportFilePath, clears the grid, makes the branch
    ''' number the default for new rows, and scans the branch folder.
    ''' </summary>
    Private Sub SucursalLookUpEdit_EditValueChanged(sender As System.Object, e As System.EventArgs) Handles SucursalLookUpEdit.EditValueChanged
        If bEnableEvents Then
            bEnableEvents = False

            Try
                SetProgramMessage("Cargamos la configuración de la sucursal a importar...")

                If SucursalLookUpEdit.EditValue IsNot Nothing AndAlso IsNumeric(SucursalLookUpEdit.EditValue) Then
                    Dim NumDoc As Integer = CInt(SucursalLookUpEdit.EditValue)


                    Dim dt As DataTable = CType(SucursalLookUpEdit.Properties.DataSource, DataTable)

                    If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then

                        ' Returning from inside Try still runs the Finally block, so the event
                        ' flag and cursor are restored.
                        If Not dt.Columns.Contains("ImportFilePath") Then
                            MessageBox.Show("Esta opcion no funcionará correctamente si no crea y configura el campo [ImportFilePath] del book [aud_sucursal]")
                            Return
                        End If

                        ' Builds a filter such as "NUM_DOC = 5" and uses the first matching branch
                        ' row.
                        Dim rows() As DataRow = dt.Select(String.Format("NUM_DOC = {0}", NumDoc), "", DataViewRowState.CurrentRows)

                        If rows IsNot Nothing AndAlso rows.Length > 0 Then

                            ImportXmlPathButtonEdit.EditValue = rows(0)("ImportFilePath").ToString

                            Dim datatableCurrent As DataTable = CType(ValidatedFilesGridControl.DataSource, DataTable)
                            ' Clear empties the bound table but keeps its columns. The
                            ' DefaultValue set next then applies to every row built afterward by
                            ' DataTable.NewRow.
                            datatableCurrent.Clear()
                            ' cargaSourceTable writes "" to Sucursal only when the cell is DBNull.
                            ' With a default of 5, every row from this scan keeps 5 as its branch.
                            datatableCurrent.Columns("Sucursal").DefaultValue = NumDoc

                            ' An empty ImportFilePath makes the directory constructor in
                            ' GetDirectoryFiles throw. The Catch block below shows that message.
                            GetDirectoryFiles(CStr(ImportXmlPathButtonEdit.EditValue), True)
                        End If
                    End If
                Else
                    MessageBox.Show("Debe seleccionar una sucursal válida del combo.")
                End If

            Catch ex As Exception
                MessageBox.Show(ex.Message)
            Finally
                SetProgramMessage()
                Cursor = Cursors.Default
                bEnableEvents = True
            End Try
        End If
    End Sub

#Region "Methods"

    ''' <summary>
    ''' Builds the 34-column grid table. Each column is created without a type, so every value is
    ''' stored as text. DataRow lookups by name also ignore case when the name is unique, which is
    ''' why Row("UUID") elsewhere finds the "uuid" column.
    ''' </summary>
    Private Function CreateSourceTable() As DataTable
        Dim dt As New DataTable

        Dim ColumnNames() As String = {"FechaFacturacion", "FechaTimbrado", "IsValid", "Origen", "uuid", "Serie", "RFCEmisor", "RFCReceptor", "RazonSocialEmisor", "RazonSocialReceptor", "Subtotal",
                                      "FullFileName", "TasaIva", "Iva", "Descuento", "Total", "XML", "Folio", "TipoComprobante", "ResultMessage", "FileName", "IdBitacora", "Anio", "Mes", "Moneda", "TipoCambio",
                                       "Sucursal", "Version", "FormaDePago", "MetodoDePago", "TipoNomina", "ClaveNomina", "PeriocidadPago", "Cancelado"}

        For Each ColumnName As String In ColumnNames
            Dim Columna As New DataColumn(ColumnName)
            dt.Columns.Add(Columna)
        Next

        Return dt
    End Function


    ''' <summary>
    ''' Parses one text file into master records, turns each into a row with cargaSourceTable, and
    ''' appends it to the grid. It returns the entire grid table rather than only the new rows, so
    ''' callers that keep earlier rows must remember where this file's rows begin.
    ''' </summary>
    Public Function ImportDocument(GeneralConfigInfo As CLS_GeneralConfigInfo, FilePath As String, ProcessedPath As String, ErrorPath As String, ByRef BitacoraInfo As CLS_BitacoraInfo) As DataTable
        Dim Row As DataRow() = Nothing
        Dim ImportTxtFileBAL As New CLS_ImportTxtFileBAL
        Dim MaestraCollInfo As New List(Of CLS_gMaestraInfo)

        MaestraCollInfo = ImportTxtFileBAL.ImportTxtFile2(FilePath, ProcessedPath, ErrorPath)

        For Each MaestraInfo As CLS_gMaestraInfo In MaestraCollInfo
            Dim dtrow As DataRow = cargaSourceTable(MaestraInfo, m_DataSource, FilePath)
            TryCast(ValidatedFilesGridControl.DataSource, DataTable).Rows.Add(dtrow)
            ' Lets the grid repaint between rows. Handlers raised meanwhile are held back by
            ' bEnableEvents.
            Application.DoEvents()
        Next

        Return TryCast(ValidatedFilesGridControl.DataSource, DataTable)
    End Function

#End Region

    ''' <summary>
    ''' Loads the general settings, creates the error and processed folders, and binds a fresh grid
    ''' table. It then either fills the branch lookup from the branch book or falls back to the
    ''' three-folder mode.
    ''' </summary>
    Private Sub LoadImportOptions()
        m_GeneralConfigBAL = New CLS_GeneralConfigBAL()
        m_GeneralConfigInfo = m_GeneralConfigBAL.GetGeneralConfig()

        m_DataSource = CreateSourceTable()
        ValidatedFilesGridControl.DataSource = m_DataSource

        If m_GeneralConfigInfo IsNot Nothing Then
            With m_GeneralConfigInfo
                ' CreateDirectory throws on an empty or null path. Load then shows the exception,
                ' and the folder edits stay unfilled.
                If Not IO.Directory.Exists(.ImportErrorPath) Then
                    IO.Directory.CreateDirectory(.ImportErrorPath)
                End If

                If Not IO.Directory.Exists(.ImportProcesedPath) Then
                    IO.Directory.CreateDirectory(.ImportProcesedPath)
                End If

                ImportErrorPathButtonEdit.Text = .ImportErrorPath
                ImportProcesedPathButtonEdit.Text = .ImportProcesedPath
            End With
        End If

        Dim BookBal As New CoreFoundation.eBook.BusinessLayer.CLS_Book
        Dim BookDataset As CoreFoundation.eBook.BusinessLayer.CLS_BookDataset = Nothing

        ' The branch book must exist and contain rows for the lookup mode to be used. Otherwise
        ' the selector is hidden and the configured folders are shown.
        If BookBal.ChkifBookExists("aud_sucursales") Then
            BookDataset = New CoreFoundation.eBook.BusinessLayer.CLS_BookDataset("aud_sucursales", "")
        End If

        If BookDataset IsNot Nothing AndAlso BookDataset.HeaderTable.Rows.Count > 0 Then

            SucursalLookUpEdit.Properties.DataSource = BookDataset.HeaderTable
            SucursalLookUpEdit.Properties.DisplayMember = "Nombre"
            SucursalLookUpEdit.Properties.ValueMember = "NUM_DOC"

            If Not BookDataset.HeaderTable.Columns.Contains("ImportFilePath") Then
                MessageBox.Show("Para que la importación funcione por sucursal, deber crear y configurar el campo [ImportFilePath] en el book [Aud_Sucursales].")
            End If

            If SucursalParam IsNot Nothing Then
                bEnableEvents = True
                ' Because events were just re-enabled, this assignment raises the branch handler,
                ' which clears the grid and scans that branch's folder.
                SucursalLookUpEdit.EditValue = CDec(SucursalParam)
                End
            End If
        Else
            ' Without branches, the selector is hidden and the ribbon group that holds the folder
            ' search is shown.
            SucursalLayoutControlItem.Visibility = DevExpress.XtraLayout.Utils.LayoutVisibility.Never

            RibbonPageGroup2.Visible = True

            If m_GeneralConfigInfo IsNot Nothing Then
                With m_GeneralConfigInfo

                    Dim ImportXmlPath As String = ""
                    Dim ImportXMLRecibidas As String = ""
                    Dim ImportXMLRecibos As String = ""

                    Try
                        ' ImportXmlPath holds up to three comma-separated folders, placed in
                        ' positions 0, 1 and 2. If an entry is missing, the index throws, the
                        ' empty Catch swallows it, and that edit stays blank. For example,
                        ' "D:\A,D:\B" leaves the third edit empty.
                        ImportXmlPath = m_GeneralConfigInfo.ImportXmlPath.Split(","c)(0)

                        If (Not IO.Directory.Exists(ImportXmlPath)) Then
                            ' A folder that does not exist keeps its path but takes the drive root
                            ' of the current directory. For example, "D:\Facturas\XML" becomes
                            ' "C:\Facturas\XML" when the program runs from drive C. A relative
                            ' path has an empty root, so the whole path is kept and the current
                            ' root is put in front of it.
                            Dim val As String = ImportXmlPath.Substring(System.IO.Path.GetPathRoot(ImportXmlPath).Length)
                            Dim root As String = System.IO.Path.GetPathRoot(Environment.CurrentDirectory)
                            ImportXmlPath = root + val
                        End If

                    Catch ex As Exception
                    End Try

                    Try
                        ImportXMLRecibidas = m_GeneralConfigInfo.ImportXmlPath.Split(","c)(1)
                        If (Not IO.Directory.Exists(ImportXMLRecibidas)) Then
                            Dim val As String = ImportXMLRecibidas.Substring(System.IO.Path.GetPathRoot(ImportXMLRecibidas).Length)
                            Dim root As String = System.IO.Path.GetPathRoot(Environment.CurrentDirectory)
                            ImportXMLRecibidas = root + val
                        End If
                    Catch ex As Exception

                    End Try

                    Try
                        ImportXMLRecibos = m_GeneralConfigInfo.ImportXmlPath.Split(","c)(2)

                        If (Not IO.Directory.Exists(ImportXMLRecibos)) Then
                            Dim val As String = ImportXMLRecibos.Substring(System.IO.Path.GetPathRoot(ImportXMLRecibos).Length)
                            Dim root As String = System.IO.Path.GetPathRoot(Environment.CurrentDirectory)
                            ImportXMLRecibos = root + val
                        End If
                    Catch ex As Exception

                    End Try


                    ImportXmlPathButtonEdit.Text = ImportXmlPath
                    ImportXMLRecibidasEdit.Text = ImportXMLRecibidas
                    ImportXMLRecibosEdit.Text = ImportXMLRecibos

                End With
            End If
        End If
    End Sub


    ''' <summary>
    ''' Finds every .txt file under Directory, including subfolders. It skips files whose creation
    ''' time falls outside the date range, parses each remaining file through ImportDocument, and
    ''' imports only the rows that file added. Any error is rethrown with its stack trace for the
    ''' calling handler to show.
    ''' </summary>
    Private Sub GetDirectoryFiles(Directory As String, MoveTXT As Boolean)
        Try
            SetProgramMessage("Obteniendo información del directorio...")
            Dim fileList() As IO.FileInfo = New IO.DirectoryInfo(Directory).GetFiles("*.txt", IO.SearchOption.AllDirectories)
            ' When MoveTXT is false, empty paths are passed on. Every call in this form passes
            ' true.
            Dim ErrorPath As String = CStr(IIf(MoveTXT, ImportErrorPathButtonEdit.Text, String.Empty))
            Dim ProcessedPath As String = CStr(IIf(MoveTXT, ImportProcesedPathButtonEdit.Text, String.Empty))

            Dim GeneralConfigBAL As New CLS_GeneralConfigBAL

            SetProgramMessage("Obteniendo información de la configuración general...")
            ' Reads the general configuration afresh on each scan, so settings changed since load
            ' apply here.
            Dim GeneralConfigInfo As CLS_GeneralConfigInfo = GeneralConfigBAL.GetGeneralConfig

            SplashScreenManager2.ShowWaitForm()
            SplashScreenManager2.SetWaitFormCaption("Obteniendo informacion del  comprobante")
            Application.DoEvents()

            Dim Counter As Integer = 1
            SetProgramMessage("Inicia el ciclo entre los documentos...")
            For Each info As IO.FileInfo In fileList
                ' A file is skipped when it was created before the start date or after the end
                ' date. Either bound also works alone, and an empty bound does not filter. For
                ' example, a range over one month skips a file created in the next month.
                If FiniTextEdit.EditValue IsNot Nothing AndAlso FiniTextEdit.EditValue <> "" AndAlso FfinTextEdit.EditValue IsNot Nothing AndAlso FfinTextEdit.EditValue <> "" AndAlso ((info.CreationTime < FiniTextEdit.DateTime) Or
                    (info.CreationTime > FfinTextEdit.DateTime)) Then
                    Continue For
                End If

                If FiniTextEdit.EditValue IsNot Nothing AndAlso FiniTextEdit.EditValue <> "" AndAlso info.CreationTime < FiniTextEdit.DateTime Then
                    Continue For
                End If

                If FfinTextEdit.EditValue IsNot Nothing AndAlso FfinTextEdit.EditValue <> "" AndAlso info.CreationTime > FfinTextEdit.DateTime Then
                    Continue For
                End If

                ' The total counts every file found, including those skipped by the date filter,
                ' so the shown number can stop below the total.
                SplashScreenManager2.SetWaitFormDescription(String.Format("{0} de {1} Arhivos", Counter, fileList.Count))

                Dim BitacoraInfo As CLS_BitacoraInfo = Nothing
                ' Row count before this file is parsed. If the grid already holds 4 rows and the
                ' file yields 3, only rows 4 to 6 are imported below.
                Dim FirstRow As Integer = TryCast(ValidatedFilesGridControl.DataSource, DataTable).Rows.Count
                Dim dt As DataTable = ImportDocument(GeneralConfigInfo, info.FullName, ProcessedPath, ErrorPath, BitacoraInfo)
                Dim internalCoutner As Integer = 0
                For RowIndex As Integer = FirstRow To dt.Rows.Count - 1
                    Dim row As DataRow = dt.Rows(RowIndex)
                    ' The inner counter starts at 0, so the first voucher of three shows as "0 de
                    ' 3".
                    SplashScreenManager2.SetWaitFormDescription(String.Format("{0} de {1} Comprobantes", internalCoutner, dt.Rows.Count - FirstRow))

                    ' The file counter is passed, not the row index. Import's focus move therefore
                    ' points at row Counter - 1 for every voucher of this file.
                    ImportComprobante(row, Counter, BitacoraInfo, ProcessedPath, ErrorPath)
                    internalCoutner += 1
                Next

                ValidateFiles1GridView.FocusedRowHandle = Counter - 1
                Counter += 1
                Application.DoEvents()
            Next

        Catch ex As Exception
            ' The handlers display this wrapped message, so the original stack trace reaches the
            ' user as text.
            Throw New Exception(String.Format("{0}: {1}{2}", ex.Message, vbNewLine, ex.StackTrace))
        Finally
            SetProgramMessage()

            If SplashScreenManager2.IsSplashFormVisible Then
                SplashScreenManager2.CloseWaitForm()
            End If
        End Try


    End Sub

    ''' <summary>
    ''' Finds which registered company connections belong to the row's emitter and receiver RFCs. It
    ''' imports under the emitter's connection, and then under the receiver's connection when that
    ''' one is different. When neither RFC is registered, it imports once under the current
    ''' connection.
    ''' </summary>
    Private Sub ImportComprobante(Row As DataRow, Counter As Integer, BitacoraInfo As CLS_BitacoraInfo, ProcessedPath As String, ErrorPath As String)
        Dim conne As String = PROCNASA.[GLOBAL].CONFIG.SystemConnectionString
        ' The parameter is passed ByVal, so this new log record exists only for this row. The same
        ' object is reused by both Import calls when two connections apply, and each call saves
        ' it.
        BitacoraInfo = New CLS_BitacoraInfo

        Dim comconBal As New CLS_ComConBAL()
        Dim comconcoll As New List(Of CLS_CompConInfo)
        Dim ce As String = ""
        Dim cr As String = ""

        comconcoll = comconBal.GetEntityObjects()
        For Each item As CLS_CompConInfo In comconcoll
            ' When several entries share an RFC, the last match in the list wins.
            If item.RFC = Row("RFCEmisor") Then
                ce = item.Conn
            End If

            If item.RFC = Row("RFCReceptor") Then
                cr = item.Conn
            End If
        Next

        ' This case needs no Try because the connection is not changed.
        If ce = "" AndAlso cr = "" Then
            Import(Row, Counter, BitacoraInfo, ProcessedPath, ErrorPath)
        End If

        Try
            If ce <> "" Then
                PROCNASA.[GLOBAL].CONFIG.SystemConnectionString = ce
                Import(Row, Counter, BitacoraInfo, ProcessedPath, ErrorPath)
            End If

            ' When both RFCs map to the same connection, for example a company invoicing itself,
            ' the row is imported into that database only once.
            If cr <> "" AndAlso cr <> ce Then
                PROCNASA.[GLOBAL].CONFIG.SystemConnectionString = cr
                Import(Row, Counter, BitacoraInfo, ProcessedPath, ErrorPath)
            End If
        Finally
            ' Restores the connection that was active on entry, even when an import fails.
            PROCNASA.[GLOBAL].CONFIG.SystemConnectionString = conne
        End Try
    End Sub

    ''' <summary>
    ''' Looks up the voucher's master record by UUID. If there is no invoice for it yet and the
    ''' company's RFC is the emitter or the receiver, it saves the master when new, then the
    ''' invoice, then its IVA transfer line. A duplicate, a foreign voucher or an error marks the
    ''' row with IsValid 2, and the first two cases also move the file to the error folder. The log
    ''' record is saved in every case.
    ''' </summary>
    Private Sub Import(Row As DataRow, Counter As Integer, BitacoraInfo As CLS_BitacoraInfo, ProcessedPath As String, ErrorPath As String)
        Dim MaestraBAL As New CLS_gMaestraBAL
        Dim GComprobanteInfo As CLS_gComprobanteInfo = Nothing
        Dim ComprobanteBal As New CLS_gComprobanteBAL
        Dim BitacoraBal As New CLS_BitacoraBAL
        Dim gTrasladosBAL As New CLS_gTrasladosBAL
        Dim RetencionesBAL As New CLS_gRetencionesBAL
        Dim ioxmlBAL As New CLS_IoXMLBAL
        ' The path arguments are replaced by the current edit texts, so the folders shown on
        ' screen are the ones used.
        ErrorPath = ImportErrorPathButtonEdit.Text
        ProcessedPath = ImportProcesedPathButtonEdit.Text
        Dim IdGmaestra As Integer = 0

        Try
            Application.DoEvents()
            ' cargaSourceTable already uppercased the uuid cell. The lookup therefore compares the
            ' same text that Import later stores as UUID.
            Dim Maestra As CLS_gMaestraInfo = MaestraBAL.GetEntityObjectsByUUID(CStr(Row("UUID")))
            If Maestra Is Nothing Then
                Maestra = CreategMaestraObject(Row)
                ' An empty discount cell becomes 0 instead of failing in CDbl.
                Maestra.Descuento = CDbl(If(String.IsNullOrWhiteSpace(Row("Descuento").ToString), 0, Row("Descuento")))
            Else
                IdGmaestra = Maestra.ID
                ' A master record without an invoice leaves GComprobanteInfo as Nothing. The
                ' invoice is then created against the existing master id, and no second master is
                ' saved.
                GComprobanteInfo = ComprobanteBal.GetEntityObject(IdGmaestra)
            End If

            If GComprobanteInfo Is Nothing Then
                ' The company is read under the connection in effect, so it follows
                ' ImportComprobante's switch to another company's database.
                Dim CompaniaActual As CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_CompaniaInfo = New CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL With {.ConnectionString = PROCNASA.[GLOBAL].CONFIG.SystemConnectionString}.GetCompaniaInfo()
                If CompaniaActual Is Nothing Then CompaniaActual = CompanyInfo
                ' A voucher whose emitter and receiver RFCs both differ from the company's is
                ' rejected below.
                If CompaniaActual.Rfc = Row("RFCEmisor") OrElse CompaniaActual.Rfc = Row("RFCReceptor") Then
                    GComprobanteInfo = New CLS_gComprobanteInfo

                    With GComprobanteInfo
                        .CondicionesDePago = ""
                        ' An empty discount leaves the property at its default.
                        If Not String.IsNullOrWhiteSpace(Row("Descuento").ToString) Then
                            .Descuento = CDbl(Row("Descuento"))
                        End If
                        .EmisorCalle = ""
                        .EmisorCodigoPostal = ""
                        .EmisorColonia = ""
                        .EmisorEstado = ""
                        .EmisorMunicipio = ""
                        .EmisorNoExterior = ""
                        .EmisorPais = ""
                        .EmisorRazonSocial = CStr(Row("RazonSocialEmisor"))
                        .EmisorRFC = CStr(Row("RFCEmisor"))
                        .InvoiceDate = CDate(Row("FechaFacturacion"))
                        .FechaTimbrado = CDate(Row("FechaTimbrado"))
                        .Folio = CStr(Row("Folio"))
                        .FormaDePago = CStr(Row("FormaDePago"))
                        ' The master is saved here only when it is new, and the id that Save
                        ' returns links the invoice. If SaveLayout later fails, the master stays
                        ' saved. A rerun then finds it by UUID and takes the existing-master path.
                        .IdgMaestra = CInt(If(IdGmaestra > 0, IdGmaestra, MaestraBAL.Save(Maestra, CStr(Row("FullFileName")), Nothing)))
                        .NoCertificadoSAT = ""
                        .ReceptorCalle = ""
                        .ReceptorCodigoPostal = ""
                        .ReceptorColonia = ""
                        .ReceptorEstado = ""
                        .ReceptorMunicipio = ""
                        .ReceptorNoExterior = ""
                        .ReceptorPais = ""
                        .ReceptorRazonSocial = CStr(Row("RazonSocialReceptor"))
                        .ReceptorRFC = CStr(Row("RFCReceptor"))
                        .SelloCFD = ""
                        .SelloSAT = ""
                        .Serie = CStr(Row("Serie"))
                        .Subtotal = CDbl(Row("Subtotal"))
                        .Total = CDbl(Row("Total"))
                        .UUID = Row("UUID").ToString.ToUpper
                        .Iva = CDbl(If(String.IsNullOrWhiteSpace(Row("Iva").ToString), 0, Row("Iva")))
                    End With

                    ' SaveLayout returns the new id. A value of 0 or less skips the tax line.
                    GComprobanteInfo.Id = ComprobanteBal.SaveLayout(GComprobanteInfo)

                    Row("ResultMessage") = "Importado ok"


                    BitacoraInfo.IdgMaestra = GComprobanteInfo.IdgMaestra
                    BitacoraInfo.Message = CStr(Row("ResultMessage"))

                    If GComprobanteInfo.Id > 0 Then
                        ' Looks for an existing IVA "Tasa" transfer with tax key 002, this
                        ' invoice's id and the same amount, using a filter such as "[importe]=160
                        ' AND [IdComprobante]=42". The amount is formatted with String.Format
                        ' under the current culture. A match is reused and rewritten, and
                        ' otherwise a new record is filled in.
                        Dim TrasladosInfo As CLS_gTrasladosInfo = gTrasladosBAL.GetEntityObjects(String.Format("[{0}]='002' AND [{1}]='IVA' AND [{2}]='Tasa' AND [{3}]={4} AND [{5}]={6} ", "Clave_Impuesto", "impuesto", "Tipo Factor", "importe", GComprobanteInfo.Iva, "IdComprobante", GComprobanteInfo.Id), gTrasladosBAL.ConnectionString)
                        If TrasladosInfo Is Nothing Then
                            TrasladosInfo = New CLS_gTrasladosInfo
                        End If

                        With TrasladosInfo
                            .IdComprobante = GComprobanteInfo.Id
                            .Clave_Impuesto = "002"
                            .impuesto = "IVA"
                            .TipoFactor = "Tasa"
                            ' The rate comes from the TasaIva cell that cargaSourceTable extracts
                            ' from Observaciones1. A missing or empty rate is stored as 0.
                            .tasa = CDec(If(String.IsNullOrWhiteSpace(Row("TasaIva").ToString), 0, Row("TasaIva")))
                            .importe = CDec(GComprobanteInfo.Iva)
                        End With

                        gTrasladosBAL.Save(TrasladosInfo)
                    End If
                Else
                    ' The file is moved from the current month's processed folder to the matching
                    ' error folder.
                    Row("ResultMessage") = "El comprobante no fue emitido por ni para esta empresa"
                    Row("IsValid") = 2
                    BitacoraInfo.IdgMaestra = IdGmaestra
                    BitacoraInfo.Message = CStr(Row("ResultMessage"))

                    MoverArchivoExcepcion(ProcessedPath, ErrorPath, CStr(Row("FileName")))
                End If
            Else
                ' For example, a voucher with series A and folio 1024 is reported as "Ya existe el
                ' comprobante A-1024".
                Row("ResultMessage") = String.Format("Ya existe el comprobante {0}-{1}", Row("Serie"), Row("Folio"))
                Row("IsValid") = 2
                BitacoraInfo.IdgMaestra = IdGmaestra
                BitacoraInfo.Message = CStr(Row("ResultMessage"))

                MoverArchivoExcepcion(ProcessedPath, ErrorPath, CStr(Row("FileName")))
            End If

        Catch ex As Exception

            ' Conversion or save errors, such as a date cell CDate cannot parse, are recorded on
            ' the row and in the log. In this case the file is not moved.
            Row("ResultMessage") = ex.Message
            Row("IsValid") = 2
            BitacoraInfo.Message = CStr(Row("ResultMessage"))
        Finally
            Application.DoEvents()
            ValidateFiles1GridView.FocusedRowHandle = Counter - 1
            ' Runs on success, rejection and error alike, so every processed row leaves one log
            ' entry per Import call.
            BitacoraBal.Save(BitacoraInfo)
        End Try
    End Sub


    ''' <summary>
    ''' Builds a detached row from a master record, and the caller adds it to the table. Year and
    ''' month come from the stamp date when the configured date type is "Fecha de Timbrado", and
    ''' from the invoice date otherwise. A voucher invoiced in month 12 and stamped in month 1 of
    ''' the next year is therefore filed differently under each setting. Without a configuration,
    ''' Anio stays 0 and Mes stays "".
    ''' </summary>
    Private Function cargaSourceTable(gMaestra As CLS_gMaestraInfo, DT As DataTable, FilePath As String) As DataRow
        Dim dr As DataRow = DT.NewRow()
        Dim file As New IO.FileInfo(FilePath)
        Dim nombre As String = file.Name
        Dim anio As Integer
        Dim mes As String = ""

        Dim generalConfigBal As New CLS_GeneralConfigDAL
        ' The general configuration is read once for every row built.
        Dim generalConfigInfo As CLS_GeneralConfigInfo = generalConfigBal.GetEntityObjects

        If generalConfigInfo IsNot Nothing Then
            If generalConfigInfo.TipoFecha = "Fecha de Timbrado" Then
                anio = gMaestra.FechaTimbrado.Year
                mes = MesEsp(gMaestra.FechaTimbrado.Month)
            Else
                anio = gMaestra.FechaFacturacion.Year
                mes = MesEsp(gMaestra.FechaFacturacion.Month)
            End If
        End If

        With gMaestra

            dr("FechaFacturacion") = .FechaFacturacion
            dr("FechaTimbrado") = .FechaTimbrado
            ' Parsed validity becomes "1" or "0". Import may later overwrite it with 2.
            dr("IsValid") = IIf(.IsValid, "1", "0")
            dr("Origen") = .Origen
            dr("uuid") = .uuid.ToUpper
            dr("Serie") = .Serie
            dr("RFCEmisor") = .RFCEmisor
            dr("RFCReceptor") = .RFCReceptor
            dr("RazonSocialEmisor") = .RazonSocialEmisor
            dr("RazonSocialReceptor") = .RazonSocialReceptor
            dr("Subtotal") = .Subtotal
            dr("FullFileName") = FilePath
            dr("Iva") = .Iva
            dr("Total") = .Total
            dr("XML") = ""
            dr("Folio") = .Folio
            dr("TipoComprobante") = .TipoComprobante.ToUpper
            dr("ResultMessage") = ""
            dr("FileName") = nombre
            dr("IdBitacora") = ""
            dr("Anio") = anio
            dr("Mes") = mes
            dr("Moneda") = .Moneda
            dr("TipoCambio") = .TipoDeCambio
            ' Keeps the branch number supplied by the column's DefaultValue, and writes "" only
            ' when no default was set.
            If IsDBNull(dr("Sucursal")) Then
                dr("Sucursal") = ""
            End If
            dr("Version") = .Version
            dr("FormaDePago") = .FormaDePago
            dr("MetodoDePago") = .MetodoDePago
            dr("TipoNomina") = .TipoNomina
            dr("ClaveNomina") = .ClaveNomina
            dr("PeriocidadPago") = .PeriodicidadPago
            dr("Cancelado") = .Cancelado
            dr("Descuento") = .Descuento
            ' Extracts the IVA rate from the bracketed key/value text kept in Observaciones1.
            dr("TasaIVA") = GetStringValue(.Observaciones1, "TasaIVA")

        End With
        Return dr

    End Function

    ''' <summary>
    ''' Reads a value from text made of "[Key=Value]" segments. For example,
    ''' "[TasaIVA=0.16][Otro=1]" with key TasaIVA splits on the brackets into "TasaIVA=0.16" and
    ''' "Otro=1", finds the segment that starts with "TasaIVA=", and returns "0.16". It returns
    ''' Nothing for empty input, a missing key, or any exception.
    ''' </summary>
    Public Function GetStringValue(ByVal str As String, ByVal Key As String) As String
        Try
            If (Not String.IsNullOrEmpty(str)) AndAlso (Not String.IsNullOrEmpty(Key)) AndAlso str.Contains(String.Format("[{0}=", Key.Trim)) Then
                Dim Words As List(Of String) = str.Split(New String() {"[", "]"}, StringSplitOptions.RemoveEmptyEntries).ToList
                Dim keyVal As String = Words.Find(Function(x As String) x.StartsWith(Key + "="))
                If Not String.IsNullOrWhiteSpace(keyVal) Then
                    ' Skips the key and the equals sign, so the length taken is the segment length
                    ' minus Key.Length + 1, and the result is trimmed.
                    Return (keyVal.Substring(Key.Length + 1, keyVal.Length - Key.Length - 1)).Trim
                End If
            End If
        Catch ex As Exception
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Builds a new master record from a grid row. It normalises the origin and voucher-type texts
    ''' and chooses an unclassified grouping for the record. It returns Nothing when the row is
    ''' Nothing.
    ''' </summary>
    Public Shared Function CreategMaestraObject(Row As DataRow) As CLS_gMaestraInfo
        Try
            If Row IsNot Nothing Then
                Dim MaestraInfo As New CLS_gMaestraInfo
                Dim AgrupacionesBAL As New CLS_AgrupacionesBAL

                With MaestraInfo
                    .FechaTimbrado = CDate(Row("FechaTimbrado"))
                    .Folio = If(Row("Folio") IsNot DBNull.Value, Row("Folio").ToString.Trim, "")
                    .FechaFacturacion = CDate(Row("FechaFacturacion"))
                    .Iva = CDbl(Row("Iva"))

                    Dim AgrupacionInfo As CLS_AgrupacionesInfo
                    ' Matching ignores case, so "Cliente" and "CLIENTES" both become "Clientes".
                    ' An origin not listed leaves Origen at its default.
                    Select Case Row("Origen").ToString.ToLower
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
                    .Serie = If(Row("Serie") IsNot DBNull.Value, Row("Serie").ToString, "")
                    .Subtotal = CDbl(Row("Subtotal"))
                    .Total = CDbl(Row("Total"))
                    .uuid = Row("uuid").ToString.ToUpper
                    .XML = Row("XML").ToString
                    .VersionCFDI = Row("Version").ToString

                    .ClaveNomina = CStr(Row("ClaveNomina"))
                    .TipoNomina = CStr(Row("TipoNomina"))

                    ' One-letter types become words, so "I" becomes "ingreso" and "P" becomes
                    ' "pago". Any other value is kept lowercased.
                    If Trim(CStr(Row("TipoComprobante"))) = "I" Then
                        .TipoComprobante = "ingreso"
                    ElseIf Trim(CStr(Row("TipoComprobante"))) = "E" Then
                        .TipoComprobante = "egreso"
                    ElseIf Trim(CStr(Row("TipoComprobante"))) = "T" Then
                        .TipoComprobante = "traslado"
                    ElseIf Trim(CStr(Row("TipoComprobante"))) = "N" Then
                        .TipoComprobante = "nomina"
                    ElseIf Trim(CStr(Row("TipoComprobante"))) = "P" Then
                        .TipoComprobante = "pago"
                    Else
                        .TipoComprobante = Row("TipoComprobante").ToString.ToLower
                    End If

                    .Año = CInt(Row("Anio"))
                    .Mes = CStr(Row("Mes"))

                    .Moneda = Row("Moneda").ToString.Trim

                    ' A non-numeric exchange rate leaves TipoDeCambio at its default.
                    If IsNumeric(Row("TipoCambio")) Then
                        .TipoDeCambio = CDbl(IIf(IsDBNull(Row("TipoCambio")), 0, Row("TipoCambio")))
                    End If

                    .Informacion = "No se ha validado este documento."

                    ' Tries the unclassified group for this origin and type first. Payroll ("N")
                    ' then falls back to the "egreso" group, and every type finally falls back to
                    ' "ingreso". If none exists, AgrupacionId stays unset.
                    AgrupacionInfo = AgrupacionesBAL.GetAgrupacionSinClasificar(.Origen, .TipoComprobante)

                    If Trim(CStr(Row("TipoComprobante"))) = "N" Then
                        If AgrupacionInfo Is Nothing Then
                            AgrupacionInfo = AgrupacionesBAL.GetAgrupacionSinClasificar(.Origen, "egreso")
                        End If
                    End If

                    If AgrupacionInfo Is Nothing Then
                        AgrupacionInfo = AgrupacionesBAL.GetAgrupacionSinClasificar(.Origen, "ingreso")
                    End If

                    If AgrupacionInfo IsNot Nothing Then
                        .AgrupacionId = AgrupacionInfo.Id
                    End If

                    .FormaDePago = CStr(Row("FormaDePago"))
                    .MetodoDePago = CStr(Row("MetodoDePago"))

                End With

                Return MaestraInfo
            End If
        Catch ex As Exception
            ' Rethrows to the caller, which records the message on the row through Import's Catch
            ' block.
            Throw ex
        End Try

        Return Nothing
    End Function

    ''' <summary>
    ''' Maps month numbers 1 to 12 to Spanish month names for the Mes column. Any other number gives
    ''' "".
    ''' </summary>
    Public Function MesEsp(ByVal Op As Integer) As String
        Dim Mes As String = ""

        Select Case Op
            Case 1
                Mes = "Enero"
            Case 2
                Mes = "Febrero"
            Case 3
                Mes = "Marzo"
            Case 4
                Mes = "Abril"
            Case 5
                Mes = "Mayo"
            Case 6
                Mes = "Junio"
            Case 7
                Mes = "Julio"
            Case 8
                Mes = "Agosto"
            Case 9
                Mes = "Septiembre"
            Case 10
                Mes = "Octubre"
            Case 11
                Mes = "Noviembre"
            Case 12
                Mes = "Diciembre"
        End Select

        Return Mes

    End Function

    ''' <summary>
    ''' Moves a file from this month's processed subfolder to this month's error subfolder. Both
    ''' subfolders are named "_yyyyMM" from the current year and month, for example "C:\Proc"
    ''' becomes "C:\Proc\_yyyyMM" with those digits. Only the error subfolder is created when
    ''' missing.
    ''' </summary>
    Public Sub MoverArchivoExcepcion(ProcessedPath As String, ErrorPath As String, FileName As String)
        ProcessedPath = ProcessedPath & String.Format("\{0}", Format(Now, "_yyyyMM"))
        ErrorPath = ErrorPath & String.Format("\{0}", Format(Now, "_yyyyMM"))

        If (Not IO.Directory.Exists(ErrorPath)) Then
            IO.Directory.CreateDirectory(ErrorPath)
        End If

        Dim filePathProcessed As String = IO.Path.Combine(ProcessedPath, FileName)
        Dim filePathError As String = IO.Path.Combine(ErrorPath, FileName)

        ' Nothing is moved unless the file is in the processed month folder. File.Move fails when
        ' the destination exists, so an earlier copy in the error folder is deleted first.
        If IO.File.Exists(filePathProcessed) Then
            If IO.File.Exists(filePathError) Then
                IO.File.Delete(filePathError)
            End If
            IO.File.Move(filePathProcessed, filePathError)
        End If
    End Sub

    ''' <summary>
    ''' Stores the folder chosen for the second configured path in this edit. The search button
    ''' reads it from there.
    ''' </summary>
    Private Sub ImportXMLRecibidasEdit_ButtonClick(sender As System.Object, e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs) Handles ImportXMLRecibidasEdit.ButtonClick
        Try
            If FolderBrowserDialog1.ShowDialog() = DialogResult.OK AndAlso Not String.IsNullOrEmpty(FolderBrowserDialog1.SelectedPath) Then
                Dim oButonEdit As DevExpress.XtraEditors.ButtonEdit = TryCast(sender, DevExpress.XtraEditors.ButtonEdit)
                oButonEdit.Text = FolderBrowserDialog1.SelectedPath
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message & vbNewLine & ex.StackTrace, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

    ''' <summary>
    ''' Stores the folder chosen for the third configured path in this edit. The search button reads
    ''' it from there.
    ''' </summary>
    Private Sub ImportXMLRecibosEdit_ButtonClick(sender As System.Object, e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs) Handles ImportXMLRecibosEdit.ButtonClick
        Try
            If FolderBrowserDialog1.ShowDialog() = DialogResult.OK AndAlso Not String.IsNullOrEmpty(FolderBrowserDialog1.SelectedPath) Then
                Dim oButonEdit As DevExpress.XtraEditors.ButtonEdit = TryCast(sender, DevExpress.XtraEditors.ButtonEdit)
                oButonEdit.Text = FolderBrowserDialog1.SelectedPath
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message & vbNewLine & ex.StackTrace, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub
End Class
End Namespace
