' Handles the events of a bulk XML import form. On load it checks that company data exists, offers
' to open the company configuration book if it does not, and closes the form in that case;
' otherwise it loads the import options. Ribbon buttons and the branch lookup bind a fresh or
' cleared DataTable to ValidatedFilesGridControl and pass a file or folder path to
' ImportXMLBULKNormal or GetDirectoryFiles. ImportDocument appends one parsed row per file to that
' same table. The load, import, folder, start and branch handlers share the bStart/bEnableEvents
' flags: each clears bEnableEvents on entry and restores it in Finally, so events raised while one
' of them runs are skipped.
Imports DevExpress.Utils
Imports DevExpress.XtraBars
Imports DevExpress.XtraCharts
Imports DevExpress.XtraEditors
Imports DevExpress.XtraGrid
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraLayout
Imports DevExpress.XtraSplashScreen
Imports LORVAVEX.MINETRA.Common.CoreFoundation
Imports LORVAVEX.MINETRA.MinetraCore.BussinessLayer
Imports LORVAVEX.MINETRA.MinetraCore.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects.Complementos
Imports LORVAVEX.MINETRA.WinForms
Imports LORVAVEX.MINETRA.WinForms.Common
Imports LORVAVEX.MINETRA.WinForms.Common.Classes
Imports System.IO
Imports LORVAVEX.EVRERA.INTERFACES.CatalogInterface

Namespace Forms
Partial Public Class BulkXmlImportForm
    Inherits eBookGeneralRibbonForm

    ''' <summary>
    ''' Wait form shown during imports; every handler here that may leave it open closes it in
    ''' Finally only when IsSplashFormVisible is true.
    ''' </summary>
    Private WithEvents SplashScreenManager2 As SplashScreenManager

    Public Property SucursalParam As String

    Private Sub xSYSALIX110014_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            Dim BllCompania As New CLS_CompaniaBAL
            Dim CompaniaInfo As New CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_CompaniaInfo
            ' The returned object replaces the new instance, and Nothing from GetCompaniaInfo
            ' means no company has been configured.
            CompaniaInfo = BllCompania.GetCompaniaInfo

            ' This only sets IsMisatix for a license serial that contains this fixed text; every
            ' other serial leaves it False.
            If PROCNASA.GLOBAL.CONFIG.LicenseSerial.Contains("CUST-OM00-0000-000") Then
                IsMisatix = True
            End If

            ' Whether the user answers Yes or No, the form is closed and Return skips option
            ' loading, so the form never runs without company data.
            If CompaniaInfo Is Nothing Then
                Dim r As DialogResult
                r = MessageBox.Show(String.Format("Configure los datos de la compañia antes de continuar.{0}¿Abrir configuración?", Chr(13) & Chr(10)), "", MessageBoxButtons.YesNo, MessageBoxIcon.Information)
                If r = DialogResult.Yes Then
                    Dim Id As Integer = 0
                    Dim BookInfo As New CLS_BookInfo
                    Dim BookBll As New CLS_Book
                    ' The company book is found by its fixed key, and its Id is handed to the
                    ' editor, which is shown modally before this form closes.
                    BookInfo = BookBll.GetBook("eFact_CompanyInfo")
                    Using xeBook As New eBook.xEBC110014
                        With xeBook
                            .BookId = BookInfo.Id
                            .ShowDialog()
                        End With
                    End Using
                End If
                Me.Close()
                Me.Dispose()
                Return
            End If
        Catch ex As Exception
            ' Exceptions from the company check are only reported, and execution continues to
            ' option loading below.
            MessageBox.Show(ex.Message, "", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
        ' Both flags are cleared while LoadImportOptions fills the controls, so events such as
        ' SucursalLookUpEdit.EditValueChanged fired during loading are ignored. Finally restores
        ' both even if loading throws.
        If bStart Then
            bStart = False
            If bEnableEvents Then
                bEnableEvents = False
                Cursor = Cursors.WaitCursor
                SetProgramMessage("Cargando módulo.")
                FormNameBarStaticItem.Caption = Name
                Try
                    Call LoadImportOptions()
                Catch ex As Exception
                    MessageBox.Show(ex.Message & vbCrLf & ex.StackTrace, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Finally
                    bStart = True
                    bEnableEvents = True
                    SetProgramMessage("")
                    Cursor = Cursors.Default
                End Try
            End If
        End If
    End Sub

    Private Sub ImportXMLBarButtonItem_ItemClick(sender As Object, e As ItemClickEventArgs) Handles ImportXMLBarButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            Cursor = Cursors.WaitCursor
            SetProgramMessage("Iniciando proceso de importacion.")
            Try
                Dim GMaestraInfo As New CLS_gMaestraInfo
                Dim gMaestraBll As New CLS_gMaestraBAL
                Dim BllCompania As New CLS_CompaniaBAL
                ' CompanyInfo is reloaded on every click instead of being reused from load time.
                CompanyInfo = BllCompania.GetCompaniaInfo()

                ' An empty or whitespace path means the dialog was cancelled, and nothing else
                ' happens.
                Dim path As String = CLS_FileAccess.PerformOpenFileDialog("Importacion de xml", "xml files (*.xml)|*.xml", ".xml")
                If Not String.IsNullOrWhiteSpace(path) Then
                    If MessageBox.Show("Desea Importar el archivo XML seleccionado ?" & Chr(13) & Chr(10) & path.Trim(), "Información", MessageBoxButtons.YesNo, MessageBoxIcon.Information) = DialogResult.Yes Then
                        SplashScreenManager2.ShowWaitForm()
                        SplashScreenManager2.SetWaitFormCaption("Obteniendo información")
                        SplashScreenManager2.SetWaitFormDescription("Validando xml...")
                        ' A new table is bound before importing, so rows from any previous import
                        ' disappear from the grid.
                        m_DataSource = CreateSourceTable()
                        ValidatedFilesGridControl.DataSource = m_DataSource
                        Me.ImportarXMLBULKNormal(path, False)
                    End If
                End If
            Catch ex As Exception
                MessageBox.Show(ex.Message & vbCrLf & ex.StackTrace, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Finally
                bEnableEvents = True
                Cursor = Cursors.Default
                SetProgramMessage("")
                If SplashScreenManager2.IsSplashFormVisible Then
                    SplashScreenManager2.CloseWaitForm()
                End If
            End Try
        End If
    End Sub

    Private Sub DirectoryBarButtonItem_ItemClick(sender As Object, e As ItemClickEventArgs) Handles DirectoryBarButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            Cursor = Cursors.WaitCursor
            Try
                ' The grid is reset before the folder dialog opens, so cancelling the dialog still
                ' leaves an empty grid.
                m_DataSource = CreateSourceTable()
                ValidatedFilesGridControl.DataSource = m_DataSource
                Dim path As String = CLS_Directory.SelectPath()
                If Not String.IsNullOrEmpty(path) Then
                    If MessageBox.Show("Desea Importar de la carpeta seleccionada ?" & Chr(13) & Chr(10) & path.Trim(), "Información", MessageBoxButtons.YesNo, MessageBoxIcon.Information) = DialogResult.Yes Then
                        GetDirectoryFiles(path, False)
                    End If
                End If
            Catch ex As Exception
                MessageBox.Show(ex.Message & vbCrLf & ex.StackTrace, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Finally
                bEnableEvents = True
                Cursor = Cursors.Default
                ' This handler never shows the wait form itself, so it closes one only if the form
                ' is left visible.
                If SplashScreenManager2.IsSplashFormVisible Then
                    SplashScreenManager2.CloseWaitForm()
                End If
            End Try
        End If
    End Sub

    Private Sub StartBarButtonItem_ItemClick(sender As Object, e As ItemClickEventArgs)
        If bEnableEvents Then

            bEnableEvents = False
            SetProgramMessage("Iniciando importacion al sistema.")
            Try
                ' The grid's data source is cast to DataTable here. Any failure in the cast or the
                ' row count ends in the Catch and is shown in a message box.
                If DirectCast(ValidatedFilesGridControl.DataSource, DataTable).Rows.Count > 0 Then
                    Dim ErrorPath As String = ImportErrorPathButtonEdit.Text
                    Dim ProcesedPath As String = ImportProcesedPathButtonEdit.Text
                    Dim BitacoraInfo As New CLS_BitacoraInfo

                    SplashScreenManager2.ShowWaitForm()
                    SplashScreenManager2.SetWaitFormCaption("Importando al sistema.")
                    Dim index As Integer = 1
                    For Each row As DataRow In DirectCast(ValidatedFilesGridControl.DataSource, DataTable).Rows
                    Next
                End If
            Catch ex As Exception
                MessageBox.Show(ex.Message & vbCrLf & ex.StackTrace, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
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
    ''' Scans up to three configured folders, each only if it exists. The inequality checks skip a
    ''' folder equal to an earlier one. For example, if the XML path is B and both the received and
    ''' receipts paths are A, then B is scanned, A is scanned once for the received path, and the
    ''' receipts path is skipped.
    ''' </summary>
    Private Sub SearchBarButtonItem_ItemClick(sender As Object, e As ItemClickEventArgs) Handles SearchBarButtonItem.ItemClick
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
    End Sub

    Private Sub PreviewBarButtonItem_ItemClick(sender As Object, e As ItemClickEventArgs) Handles PreviewBarButtonItem.ItemClick
        ' Preview and Excel export both work on the grid as currently displayed, including any row
        ' colouring.
        ValidatedFilesGridControl.ShowPrintPreview()
    End Sub

    Private Sub ExcelBarButtonItem_ItemClick(sender As Object, e As ItemClickEventArgs) Handles ExcelBarButtonItem.ItemClick
        CLS_Excel.ExportAndOpenExcelFile(ValidatedFilesGridControl)
    End Sub

    ''' <summary>
    ''' Highlights rows whose IsValid cell holds "2". Negative row handles are skipped because they
    ''' are not data rows.
    ''' </summary>
    Private Sub RowStryle(sender As Object, e As DevExpress.XtraGrid.Views.Grid.RowStyleEventArgs) Handles ValidateFiles1GridView.RowStyle
        Try
            If e.RowHandle >= 0 Then
                ' DBNull is tested first because converting it to String for the comparison below
                ' would throw. Any value other than "2", such as "1" or empty, keeps the default
                ' appearance.
                If Not IsDBNull(ValidateFiles1GridView.GetRowCellValue(e.RowHandle, ValidateFiles1GridView.Columns("IsValid"))) Then
                    Dim row As String = ValidateFiles1GridView.GetRowCellValue(e.RowHandle, ValidateFiles1GridView.Columns("IsValid"))
                    If Not String.IsNullOrEmpty(row) AndAlso row = "2" Then
                        e.Appearance.BackColor = Color.Salmon
                        e.Appearance.BackColor2 = Color.SeaShell
                    End If
                End If

            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message & vbCrLf & ex.StackTrace, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

    ''' <summary>
    ''' One handler serves three path editors, and the sender decides which editor receives the
    ''' chosen folder. If the dialog is cancelled or returns an empty path, the text is left
    ''' unchanged.
    ''' </summary>
    Private Sub ImportXmlPathButtonEdit_ButtonClick(sender As Object, e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs) Handles ImportProcesedPathButtonEdit.ButtonClick, ImportXmlPathButtonEdit.ButtonClick, ImportErrorPathButtonEdit.ButtonClick
        Try
            If FolderBrowserDialog1.ShowDialog() = DialogResult.OK AndAlso (Not String.IsNullOrEmpty(FolderBrowserDialog1.SelectedPath)) Then
                Dim ObjBotones As ButtonEdit = TryCast(sender, ButtonEdit)
                ObjBotones.Text = FolderBrowserDialog1.SelectedPath
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message & vbCrLf & ex.StackTrace, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

    Private Sub SucursalLookUpEdit_EditValueChanged(sender As Object, e As EventArgs) Handles SucursalLookUpEdit.EditValueChanged
        If Me.bEnableEvents Then
            Me.bEnableEvents = False
            Try
                Me.SetProgramMessage("Cargamos la configuración de la sucursal a importar...")
                ' The lookup value must be numeric, because it is converted with CInt and used in
                ' a filter expression.
                If Not Me.SucursalLookUpEdit.EditValue Is Nothing AndAlso IsNumeric(Me.SucursalLookUpEdit.EditValue) Then
                    Dim Sucursal As Integer = CInt(Me.SucursalLookUpEdit.EditValue)
                    Dim Source As DataTable = Me.SucursalLookUpEdit.Properties.DataSource
                    If Not Source Is Nothing AndAlso Source.Rows.Count > 0 Then
                        ' Without the ImportFilePath column the handler stops here. Finally still
                        ' restores the flags and the message.
                        If Not Source.Columns.Contains("ImportFilePath") Then
                            MessageBox.Show("Esta opcion no funcionará correctamente si no crea y configura el campo [ImportFilePath] del book [aud_sucursal]")
                            Return
                        End If
                        ' For branch 12 the filter is "NUM_DOC = 12" over current rows, and only
                        ' the first match is used.
                        Dim SelectedRows() As DataRow = Source.Select(String.Format("NUM_DOC = {0}", Sucursal), "", DataViewRowState.CurrentRows)
                        If Not SelectedRows Is Nothing AndAlso 0 < SelectedRows.Length Then
                            Me.ImportXmlPathButtonEdit.EditValue = SelectedRows(0).Item("ImportFilePath").ToString()
                            Dim ValidatedFilesGridTable As DataTable = Me.ValidatedFilesGridControl.DataSource
                            ' The bound table is reused rather than replaced. Its rows are
                            ' cleared, and the Sucursal default is set so that rows added by the
                            ' following scan carry the selected branch unless they set it
                            ' themselves.
                            ValidatedFilesGridTable.Clear()
                            ValidatedFilesGridTable.Columns("Sucursal").DefaultValue = Sucursal
                            ' The branch's configured folder is scanned right away, using the same
                            ' True argument that the search handler passes.
                            Me.GetDirectoryFiles(Me.ImportXmlPathButtonEdit.EditValue, True)
                        End If
                    End If
                Else
                    MessageBox.Show("Debe seleccionar una sucursal válida del combo.")
                End If
            Catch ex As Exception
                MessageBox.Show(ex.Message)
            Finally
                Me.SetProgramMessage("")
                Me.Cursor = Cursors.Default
                Me.bEnableEvents = True
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Builds the 29-column schema bound to the grid. Columns created by name alone are
    ''' String-typed, so IsValid is compared as text in RowStyle. The names IsValid and Sucursal
    ''' must stay as they are, because the row styling and the branch handler look them up.
    ''' </summary>
    Private Function CreateSourceTable() As DataTable
        Dim table As New DataTable
        Dim Columns() As String = New String() {"FechaFacturacion", "FechaTimbrado", "IsValid", "Origen", "uuid", "Serie", "RFCEmisor", "RFCReceptor", _
                                       "RazonSocialEmisor", "RazonSocialReceptor", "Subtotal", "FullFileName", "Iva", "Total", "XML", "Folio", "TipoComprobante", "ResultMessage", "FileName", "IdBitacora", "Anio", "Mes", "Moneda", "TipoCambio", "Sucursal", "Version", "FormaDePago", "MetodoDePago", "IdgMaestra"}
        For Each col As String In Columns
            Dim datacolumn As New DataColumn(col)
            table.Columns.Add(datacolumn)
        Next
        Return table
    End Function

    ''' <summary>
    ''' Parses one XML file into a row and appends it to the grid's bound table. BitacoraInfo is
    ''' passed ByRef, so the caller sees any changes GetXmlFileInfo makes to it.
    ''' </summary>
    Public Function ImportDocument(ByVal GeneralConfigInfo As CLS_GeneralConfigInfo, ByVal FilePath As String, ByVal ErrorPath As String, ByRef BitacoraInfo As CLS_BitacoraInfo) As DataRow
        Dim IoXMLBll As New CLS_IoXMLBAL
        Dim dr As DataRow = IoXMLBll.GetXmlFileInfo(GeneralConfigInfo.TipoFecha, FilePath, ErrorPath, DirectCast(ValidatedFilesGridControl.DataSource, DataTable), BitacoraInfo, False)
        ' The row comes back from a call that was given this same table. DataRowCollection.Add
        ' throws if the row belongs to a different table, so the two must match.
        DirectCast(ValidatedFilesGridControl.DataSource, DataTable).Rows.Add(dr)
        ' The value is overwritten on each call, so after a batch it holds only the information
        ' from the last file parsed.
        ComplementoComercioExterior = IoXMLBll.ComplementoComercioExteriorInfoFile
        ' DoEvents lets the grid and wait form repaint between files. Other queued events may also
        ' run, and the bEnableEvents checks in the guarded handlers keep them from starting a
        ' second import.
        Application.DoEvents()
        Return dr
    End Function
End Class
End Namespace
