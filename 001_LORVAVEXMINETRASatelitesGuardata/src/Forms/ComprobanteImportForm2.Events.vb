' Handles the ribbon and editor events of a form that reads XML files from folders and imports
' each one. A folder handler calls GetDirectoryFiles_, which keeps files whose creation time falls
' in the range set by the two date editors. For each file, ImportDocument appends a row to the
' grid's DataTable and ImportComprobante sends that row to Import under a chosen connection
' string. The handlers share the bEnableEvents flag as a guard against re-entry, since
' Application.DoEvents inside the loop lets further clicks be processed. LoadImportOptions must
' fill the grid table and the path editors before a scan, because GetDirectoryFiles_ reads both.
#Region "Imports"

Imports System.Threading

Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Guardata.Classes
Imports LORVAVEX.MINETRA.WinForms.Common.Classes

Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.GLOBAL
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks

#End Region

Namespace Forms
Partial Public Class ComprobanteImportForm2
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

#Region "Members"

#End Region

#Region "Methods"

    ''' <summary>
    ''' Imports from a folder picked by the user and moves the processed files, by passing MoveXML
    ''' True so the processed-path editor's text becomes the destination.
    ''' </summary>
    Private Sub DirectoryBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles DirectoryBarButtonItem.ItemClick

        ' The guard is cleared here and restored in Finally, so a click that arrives during a
        ' DoEvents pump inside the import loop is ignored rather than starting a second scan.
        If bEnableEvents = True Then

            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor

            Try

                '1.- Prepara la tabla temporal
                m_DataSource = CreateSourceTable()

                ValidatedFilesGridControl.DataSource = m_DataSource

                Dim Path As String = CLS_Directory.SelectPath()
                If Not String.IsNullOrEmpty(Path) Then
                    If System.Windows.Forms.MessageBox.Show($"Desea Importar de la carpeta seleccionada ?{vbNewLine}{Path.Trim}",
                                           "Información",
                                           MessageBoxButtons.YesNo,
                                           MessageBoxIcon.Information) = DialogResult.Yes Then

                        Dim RootPath As String = Path
                        Dim MaxCount As Integer = IIf(SucursalLookUpEdit.EditValue > 0, CInt(SucursalLookUpEdit.EditValue), 0)
                        Dim FileFilter As String = IIf(Not String.IsNullOrEmpty(SucursalLookUpEdit.Text), SucursalLookUpEdit.Text, String.Empty)
                        Dim DestinationPath As String = ImportProcesedPathButtonEdit.Text
                        Dim RfcCode As String = ImportErrorPathButtonEdit.Text
                        Dim StartDate As DateTime = Nothing
                        Dim EndDate As DateTime = Date.Now
                        If Not String.IsNullOrEmpty(FiniTextEdit.Text) Then
                            StartDate = DateTime.Parse(FiniTextEdit.EditValue)
                        End If
                        If Not String.IsNullOrEmpty(FfinTextEdit.Text) Then
                            EndDate = DateTime.Parse(FfinTextEdit.EditValue)
                        End If

                        ' RFC is empty, so the log lines for this scan carry no company RFC.
                        Me.GetDirectoryFiles_(Directory:=RootPath,
                                              MoveXML:=True,
                                              RFC:="")

                    End If
                End If

            Catch ex As Exception
                ' GetDirectoryFiles_ rethrows its failures with the stack trace already folded
                ' into the message, so this box can show that trace twice.
                MessageBox.Show(ex.Message & vbNewLine & ex.StackTrace, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Finally
                bEnableEvents = True
                Me.Cursor = Cursors.Default

                ' Closes the wait form opened by GetDirectoryFiles_ if an exception skipped that
                ' method's own Finally.
                If SplashScreenManager2.IsSplashFormVisible Then SplashScreenManager2.CloseWaitForm()
            End Try

        End If

    End Sub

    ''' <summary>
    ''' Scans the folders configured in the three path editors without moving files and without
    ''' clearing the grid, so the new rows are appended after the existing ones.
    ''' </summary>
    Private Sub SearchBarButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles SearchBarButtonItem.ItemClick

        If bEnableEvents Then

            bEnableEvents = False

            Try

                Dim MaxCount As Integer = IIf(SucursalLookUpEdit.EditValue > 0, CInt(SucursalLookUpEdit.EditValue), 0)
                Dim FileFilter As String = IIf(Not String.IsNullOrEmpty(SucursalLookUpEdit.Text), SucursalLookUpEdit.Text, String.Empty)
                Dim DestinationPath As String = ImportProcesedPathButtonEdit.Text
                Dim RfcCode As String = ImportErrorPathButtonEdit.Text
                Dim StartDate As DateTime = Nothing
                Dim EndDate As DateTime = Date.Now
                If Not String.IsNullOrEmpty(FiniTextEdit.Text) Then
                    StartDate = DateTime.Parse(FiniTextEdit.EditValue)
                End If
                If Not String.IsNullOrEmpty(FfinTextEdit.Text) Then
                    EndDate = DateTime.Parse(FfinTextEdit.EditValue)
                End If

                ' The scans run when the first or second editor has text, or the third does. With
                ' all three empty nothing is scanned.
                If Not (String.IsNullOrEmpty(ImportXmlPathButtonEdit.Text) AndAlso String.IsNullOrEmpty(ImportXMLRecibidasEdit.Text)) _
                    OrElse Not (String.IsNullOrEmpty(ImportXMLRecibosEdit.Text)) Then

                    Dim SourcePath As String = ImportXmlPathButtonEdit.Text
                    Dim SubPath As String = ImportXMLRecibidasEdit.Text
                    Dim PatternFilter As String = ImportXMLRecibosEdit.Text

                    ' The first editor gives the folder to scan, and the second editor's text is
                    ' used only as the RFC label written in the log lines.
                    Me.GetDirectoryFiles_(Directory:=SourcePath,
                                          MoveXML:=False,
                                          RFC:=SubPath)

                    ' The third editor's text serves as both the folder to scan and the log label.
                    Me.GetDirectoryFiles_(Directory:=PatternFilter,
                                          MoveXML:=False,
                                          RFC:=PatternFilter)

                End If

            Catch ex As Exception
                ' The message box is suppressed when IsAutomatic is set, so an unattended run does
                ' not stop at a modal dialog.
                If Not IsAutomatic Then MessageBox.Show(String.Format("SearchBarButtonItem_ItemClick: {0}", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Finally
                bEnableEvents = True
            End Try


        End If

    End Sub

    Private Sub PreviewBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles PreviewBarButtonItem.ItemClick

        ' A refused click leaves before Try, so Finally does not reopen another handler's guard.
        If Not bEnableEvents Then Return

        ' Any exception from the print preview is absorbed by the empty Catch, and Finally still
        ' restores the guard and the cursor.
        Try

            If bEnableEvents = True Then

                bEnableEvents = False
                Me.Cursor = Cursors.WaitCursor

                ValidatedFilesGridControl.ShowPrintPreview()

            End If

        Catch

        Finally
            bEnableEvents = True
            Me.Cursor = Cursors.Default
        End Try

    End Sub

    Private Sub ExcelBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles ExcelBarButtonItem.ItemClick

        If Not bEnableEvents Then Return

        Try
            If bEnableEvents = True Then

                bEnableEvents = False
                Me.Cursor = Cursors.WaitCursor

                ' Exports what ValidatedFilesGridControl currently holds, which is the table built
                ' by CreateSourceTable plus any rows the scans added.
                CLS_Excel.ExportAndOpenExcelFile(ValidatedFilesGridControl)
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message & vbNewLine & ex.StackTrace, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Finally
            bEnableEvents = True
            Me.Cursor = Cursors.Default
        End Try

    End Sub

    ''' <summary>
    ''' Paints rows whose IsValid cell holds "2" with a Salmon-to-SeaShell background. The check is
    ''' skipped entirely when IsAutomatic is set.
    ''' </summary>
    Private Sub RowStryle(ByVal sender As Object, ByVal e As DevExpress.XtraGrid.Views.Grid.RowStyleEventArgs) Handles ValidateFiles1GridView.RowStyle

        If Not IsAutomatic Then
            Try
                ' Negative row handles, such as group rows, have no data row, so they are skipped
                ' before any cell is read.
                If e.RowHandle >= 0 Then
                    If (Not IsDBNull(ValidateFiles1GridView.GetRowCellValue(e.RowHandle, ValidateFiles1GridView.Columns("IsValid")))) Then
                        Dim _IsValid As String = ValidateFiles1GridView.GetRowCellValue(e.RowHandle, ValidateFiles1GridView.Columns("IsValid"))
                        If Not String.IsNullOrEmpty(_IsValid) Then
                            ' The columns from CreateSourceTable are string-typed, so the value is
                            ' compared with the text "2" rather than a number.
                            If _IsValid = "2" Then
                                e.Appearance.BackColor = Color.Salmon
                                e.Appearance.BackColor2 = Color.SeaShell
                            End If
                        End If

                    End If
                End If
            Catch ex As Exception
                MessageBox.Show(ex.Message & vbNewLine & ex.StackTrace, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End Try
        End If

    End Sub

    ''' <summary>
    ''' One handler serves three path editors, and sender decides which editor receives the chosen
    ''' folder.
    ''' </summary>
    Private Sub ImportXmlPathButtonEdit_ButtonClick(sender As Object, e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs) Handles ImportProcesedPathButtonEdit.ButtonClick, ImportXmlPathButtonEdit.ButtonClick, ImportErrorPathButtonEdit.ButtonClick

        Try

            If FolderBrowserDialog1.ShowDialog() = DialogResult.OK AndAlso Not String.IsNullOrEmpty(FolderBrowserDialog1.SelectedPath) Then
                Dim olue = TryCast(sender, DevExpress.XtraEditors.ButtonEdit)
                olue.Text = FolderBrowserDialog1.SelectedPath
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message & vbNewLine & ex.StackTrace, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try

    End Sub

    Private Sub ReporteBitacoraBarButtonItem_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles ReporteBitacoraBarButtonItem.ItemClick
        Try
            Dim bitDBal As New Core.BusinessLayer.Multiempresa.CLS_BitacoraMultiempresa_BAL
            ' Gets or creates a subset for the multi-company log, and its Id is then handed to
            ' PerformSubSet with an empty parameter table.
            Dim subsetBitacoraInfo As CLS_SubsetInfo = bitDBal.GetOrCreateSubsetGenericBitacoraMultiempresa()

            Dim subSetBal As New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_SubSet
            Dim winSubsetBitacoraInfo As New LORVAVEX.MINETRA.WinForms.eBook.CLS_Subset
            winSubsetBitacoraInfo.PerformSubSet(subsetBitacoraInfo.Id, New Hashtable, True)

        Catch ex As Exception
            MessageBox.Show(ex.Message & vbNewLine & ex.StackTrace, "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            bEnableEvents = True
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Builds the 29-column schema that ImportDocument fills and RowStryle reads. Each DataColumn
    ''' built from a name alone is of type String.
    ''' </summary>
    Private Function CreateSourceTable() As DataTable

        Dim _DataTable As New DataTable

        Dim Dataversion = New String() {"FechaFacturacion",
                                      "FechaTimbrado",
                                      "IsValid",
                                      "Origen",
                                      "uuid",
                                      "Serie",
                                      "RFCEmisor",
                                      "RFCReceptor",
                                      "RazonSocialEmisor",
                                      "RazonSocialReceptor",
                                      "Subtotal",
                                      "FullFileName",
                                      "Iva",
                                      "Total",
                                      "XML",
                                      "Folio",
                                      "TipoComprobante",
                                      "ResultMessage",
                                      "FileName",
                                      "IdBitacora",
                                      "Anio",
                                      "Mes",
                                      "Moneda",
                                      "TipoCambio",
                                      "Sucursal",
                                      "Version",
                                      "FormaDePago",
                                      "MetodoDePago",
                                      "IdgMaestra"}

        For Each _column In Dataversion

            Dim _DataColumn As New DataColumn(_column)
            _DataTable.Columns.Add(_DataColumn)

        Next

        Return _DataTable

    End Function

    ''' <summary>
    ''' Builds one row from the XML file at FilePath against the grid's own DataTable, so the row
    ''' has the columns from CreateSourceTable. It appends the row to the grid and returns it for
    ''' ImportComprobante.
    ''' </summary>
    Public Function ImportDocument(ByVal GeneralConfigInfo As CLS_GeneralConfigInfo, _
                               ByVal FilePath As String, _
                               ByVal ErrorPath As String, _
                               ByRef BitacoraInfo As CLS_BitacoraInfo) As DataRow

        Dim ioXMLBAL = New Core.BusinessLayer.CLS_IoXMLBAL With {
            .ConnectionString = CONFIG.CONN_STRING_BOOK
        }

        Dim Row = ioXMLBAL.GetXmlFileInfo(GeneralConfigInfo.TipoFecha, FilePath, ErrorPath, TryCast(Me.ValidatedFilesGridControl.DataSource, DataTable), BitacoraInfo, False)
        ' The row is added before the caller imports it, so a file whose import fails still
        ' appears in the grid with its ResultMessage.
        TryCast(Me.ValidatedFilesGridControl.DataSource, DataTable).Rows.Add(Row)
        ' Keeps the complement data read from the most recent file on the form, and each call
        ' overwrites the value left by the call before it.
        ComplementoComercioExterior = ioXMLBAL.ComplementoComercioExteriorInfoFile

        ' Pumps pending window messages so the grid repaints while the loop is still running.
        Application.DoEvents()

        Return Row

    End Function

    ''' <summary>
    ''' Loads the general configuration, resets the grid table, creates the error and processed
    ''' folders if they are missing, and copies the stored options into the editors and check boxes.
    ''' </summary>
    Private Sub LoadImportOptions()

        generalConfigBAL = New CLS_GeneralConfigBAL
        generalConfigInfo = generalConfigBAL.GetGeneralConfig()

        '1.- Prepara la tabla temporal
        m_DataSource = CreateSourceTable()

        ValidatedFilesGridControl.DataSource = m_DataSource

        If generalConfigInfo IsNot Nothing Then

            With generalConfigInfo

                If Not (IO.Directory.Exists(.ImportErrorPath)) Then IO.Directory.CreateDirectory(.ImportErrorPath)
                If Not (IO.Directory.Exists(.ImportProcesedPath)) Then IO.Directory.CreateDirectory(.ImportProcesedPath)

                ImportErrorPathButtonEdit.Text = .ImportErrorPath
                ImportProcesedPathButtonEdit.Text = .ImportProcesedPath

            End With

        End If

        If generalConfigInfo IsNot Nothing Then

            With generalConfigInfo

                ' An IsDBNull value falls back to False, so a missing setting leaves its box
                ' unchecked.
                ClienteCheckEdit.Checked = IIf(Not IsDBNull(.AutoImportClient) = True, .AutoImportClient, False)
                ProveedorCheckEdit.Checked = IIf(Not IsDBNull(.AutoImportSupplier) = True, .AutoImportSupplier, False)
                TrabajadorCheckEdit.Checked = IIf(Not IsDBNull(.AutoImportTrabajador) = True, .AutoImportTrabajador, False)
                ProductoCheckEdit.Checked = IIf(Not IsDBNull(.AutoImportProducts) = True, .AutoImportProducts, False)
                ProdProveedorCheckEdit.Checked = IIf(Not IsDBNull(.AutoImportSupplierProducts) = True, .AutoImportSupplierProducts, False)
                ProdTrabajadorCheckEdit.Checked = IIf(Not IsDBNull(.AutoImportTrabajadorProducts) = True, .AutoImportTrabajadorProducts, False)
                ChkEValidaEstatusSAT.Checked = IIf(Not IsDBNull(.ValidarEstatusSAT) = True, .ValidarEstatusSAT, False)

            End With

        End If

        RibbonPageGroup2.Visible = True

        If generalConfigInfo IsNot Nothing Then

            With generalConfigInfo
                Try
                    ' ImportXmlPath holds up to three comma-separated paths. With only "a,b", the
                    ' third index throws and the empty Catch absorbs it, leaving the first two
                    ' editors set and the third unchanged.
                    ImportXmlPathButtonEdit.Text = generalConfigInfo.ImportXmlPath.Split(",")(0)
                    ImportXMLRecibidasEdit.Text = generalConfigInfo.ImportXmlPath.Split(",")(1)
                    ImportXMLRecibosEdit.Text = generalConfigInfo.ImportXmlPath.Split(",")(2)
                Catch ex As Exception

                End Try

                ' With PastDays = 3, the range runs from three days before now to one day before
                ' now. GetDirectoryFiles_ then adds a day to the end value.
                If PastDays > 0 Then
                    FiniTextEdit.EditValue = Date.Now.AddDays(-PastDays)
                    FfinTextEdit.EditValue = Date.Now.AddDays(-1)
                End If
            End With

        End If

    End Sub

    ''' <summary>
    ''' Collects every *.xml file under Directory, including subfolders, whose creation time falls
    ''' in the date range. It imports the files one by one with a progress wait form and logs each
    ''' result under the RFC label.
    ''' </summary>
    Private Sub GetDirectoryFiles_(ByVal Directory As String, MoveXML As Boolean, ByVal RFC As String)
        Dim CounterComprob As Integer = 0
        Try
            MyBase.SetProgramMessage("Obteniendo información del directorio...")

            Dim _errorPath As String = ImportErrorPathButtonEdit.Text
            ' The end bound is the end editor's date plus one day, taken as exclusive. If the end
            ' editor holds midnight of day D, files created at any time on day D are kept. With no
            ' end value, the bound is the current time.
            Dim xmlFiles As IO.FileInfo() = (From x In New IO.DirectoryInfo(Directory).GetFiles("*.xml", IO.SearchOption.AllDirectories)
                                             Where x.CreationTime >= IIf(FiniTextEdit.EditValue IsNot Nothing, FiniTextEdit.DateTime, Date.MinValue) _
                                               AndAlso x.CreationTime < IIf(FfinTextEdit.EditValue IsNot Nothing, FfinTextEdit.DateTime.AddDays(1), Date.Now)
                                             ).ToArray

            ' Returning inside Try still runs Finally, so an empty folder logs that zero vouchers
            ' were imported.
            If xmlFiles.Length <= 0 Then Return
            saveLog(String.Format("Se detectó {0} comprobantes en el directorio: {1}", xmlFiles.Count, Directory), "INFO")

            ' When MoveXML is False, an empty string is passed to Import as the processed path.
            Dim processedPath As String = IIf(MoveXML, ImportProcesedPathButtonEdit.Text, String.Empty)
            Dim m_GeneralConfigBAL As New Core.BusinessLayer.CLS_GeneralConfigBAL With {
                .ConnectionString = CONFIG.SystemConnectionString
            }
            Dim m_GeneralConfig As CLS_GeneralConfigInfo

            MyBase.SetProgramMessage("Obteniendo información de la configuración general...")
            ' Configuration is re-read through the system connection for each scan, and the same
            ' object is handed to ImportDocument for every file.
            m_GeneralConfig = m_GeneralConfigBAL.GetGeneralConfig()

            SplashScreenManager2.ShowWaitForm()
            SplashScreenManager2.SetWaitFormCaption("Obteniendo informacion del  comprobante")
            Application.DoEvents()

            ' Once ImportDocument appends a row, counter - 1 is that row's index. For example,
            ' with 5 existing rows the first new file lands at index 5 and counter is 6.
            Dim counter As Integer = TryCast(Me.ValidatedFilesGridControl.DataSource, DataTable).Rows.Count + 1
            Dim idx As Integer = 1

            MyBase.SetProgramMessage("Inicia el ciclo entre los documentos...")
            For Each xmlFile As System.IO.FileInfo In xmlFiles

                SplashScreenManager2.SetWaitFormDescription($"{idx} de {xmlFiles.Count}")
                Try

                    Dim BitacoraInfo As CLS_BitacoraInfo = Nothing
                    Dim Row As DataRow = ImportDocument(m_GeneralConfig, xmlFile.FullName, _errorPath, BitacoraInfo)

                    ImportComprobante(Row, counter, BitacoraInfo, processedPath, _errorPath)
                    Dim msg As String = Row("ResultMessage").ToString

                    ' Only a ResultMessage containing IMPORTADO OK, in any letter case, counts
                    ' toward the total logged in Finally.
                    If msg.ToUpper.Contains("IMPORTADO OK") Then
                        CounterComprob += 1
                        saveLog(String.Format("Archivo: {0} RFCEMPRESA: {1} UUID: [{2}] Mensaje: {3}", xmlFile.Name, RFC, Row("uuid"), Row("ResultMessage")), "INFO")
                    Else
                        saveLog(String.Format("Archivo: {0} RFCEMPRESA: {1} UUID: [{2}] Mensaje: {3}", xmlFile.Name, RFC, Row("uuid"), Row("ResultMessage")), "ERROR")
                    End If

                Catch ex As Exception

                    ' The failed file is copied into a subfolder of the error path named after the
                    ' file's own parent folder, so a file from folder A goes to the error path
                    ' under A.
                    Dim errorDirectory As String = IO.Path.Combine(_errorPath, New IO.DirectoryInfo(IO.Path.GetDirectoryName(xmlFile.FullName)).Name)
                    OrganizeFiles.CopyToDirectory(xmlFile.FullName, errorDirectory, IO.Path.GetFileName(xmlFile.FullName), True)
                    saveLog(String.Format("{0}: {1}", xmlFile.FullName, ex.Message), "ERROR")

                End Try

                ' Moves grid focus to the row for this file so the user sees progress.
                ValidateFiles1GridView.FocusedRowHandle = counter - 1
                counter += 1
                idx += 1

                Application.DoEvents()

            Next

        Catch ex As Exception
            ' The rethrown exception carries the original message and stack trace in its text, and
            ' callers show that text.
            Throw New Exception(String.Format("{0}: {1}{2}", ex.Message, vbNewLine, ex.StackTrace))
        Finally
            saveLog(String.Format("Se Importó {0} comprobantes", CounterComprob), "INFO")
            MyBase.SetProgramMessage("")
            If SplashScreenManager2.IsSplashFormVisible Then SplashScreenManager2.CloseWaitForm()
        End Try

    End Sub
    ''' <summary>
    ''' Chooses the connection for a row by matching its issuer and receiver RFCs against the
    ''' configured companies, then calls Import once per distinct connection.
    ''' </summary>
    Private Sub ImportComprobante(row As DataRow,
                                  counter As Integer,
                                  BitacoraInfo As CLS_BitacoraInfo,
                                  processedPath As String,
                                  errorPath As String)

        Dim originalConnection As String = CONFIG.SystemConnectionString
        Try

            Dim m_CompConBAL As New CLS_ComConBAL
            Dim m_ComprobanteConfigInfo As New List(Of CLS_CompConInfo)
            Dim connProcnasa As String = ""
            Dim connMinetra As String = ""

            ' A failure while loading the configuration stops the row; it is not imported.
            m_ComprobanteConfigInfo = m_CompConBAL.GetEntityObjects()

            ' There is no early exit, so if several entries share an RFC, the last matching
            ' entry's connection is used.
            For Each itemConfig As CLS_CompConInfo In m_ComprobanteConfigInfo

                If itemConfig.RFC = row.Item("RFCEmisor") Then connProcnasa = itemConfig.Conn
                If itemConfig.RFC = row.Item("RFCReceptor") Then connMinetra = itemConfig.Conn

            Next

            ' When neither RFC matches a configured company, the row is imported once with
            ' whatever connection is already current. When both issuer and receiver match, the
            ' same row is imported twice, once into each company's database.
            ' CONFIG.SystemConnectionString is put back to its value on entry before returning.
            If connProcnasa = "" AndAlso connMinetra = "" Then Import(row, counter, BitacoraInfo, processedPath, errorPath)
            If connProcnasa <> "" Then
                CONFIG.SystemConnectionString = connProcnasa
                Import(row, counter, BitacoraInfo, processedPath, errorPath)
            End If
            ' When issuer and receiver map to the same connection, the second import is skipped,
            ' so a row is not imported twice into one database.
            If connMinetra <> "" AndAlso connMinetra <> connProcnasa Then
                CONFIG.SystemConnectionString = connMinetra
                Import(row, counter, BitacoraInfo, processedPath, errorPath)
            End If

        Catch ex As Exception

        Finally
            CONFIG.SystemConnectionString = originalConnection
        End Try

    End Sub

#End Region

End Class
End Namespace
