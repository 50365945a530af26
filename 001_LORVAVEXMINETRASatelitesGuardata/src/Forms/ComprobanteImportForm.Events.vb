' The form imports electronic invoice records from XML files and shows them in a grid. On load it
' reads the company data and document types, closing if no company data is set, then fills the
' import options from the general configuration. The import button checks the dates, RFC and
' document type, binds a fresh results table to the grid and starts the background worker.
' ImportDocument builds one row per file into that grid table, and ImportComprobante sends a row
' to the database of each registered company whose RFC matches the issuer or receiver. The bStart
' and bEnableEvents flags and the global CONFIG.SystemConnectionString are state shared across
' these steps.
Imports System.ComponentModel
Imports LORVAVEX.EVRERA.GLOBAL
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks
Imports LORVAVEX.MINETRA.WinForms.Common.Classes
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects.Complementos

Namespace Forms
Partial Public Class ComprobanteImportForm
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

#Region "Propiedades"
    Public Property SucursalParam As String
    Public Property ImportXML As Boolean

#End Region

    ''' <summary>
    ''' Company and document-type setup runs first; an exception there is shown in a message box,
    ''' and the option loading and TaskImportXML still run afterwards.
    ''' </summary>
    Private Sub xSYSALIX110010_Load(ByVal sender As Object, _
                                ByVal e As System.EventArgs) _
    Handles MyBase.Load

        Try

            Dim CompanyInfoBAL As New CLS_CompaniaBAL
            CompanyInfo = CompanyInfoBAL.getCompaniaInfo

            Dim clsBook As New CLS_Book
            ' The document-type list is loaded only when the gTipoDocumentos book exists and only
            ' for NUM_DOC greater than zero; otherwise the lookup gets no data source, so the
            ' import button's document-type check cannot pass.
            If clsBook.ChkifBookExists("gTipoDocumentos") Then
                dsTiposDocumentos = New CLS_BookDataset("gTipoDocumentos", "NUM_DOC > 0")
            End If

            If Not dsTiposDocumentos Is Nothing Then
                If dsTiposDocumentos.HeaderTable.Rows.Count > 0 Then
                    Me.TipoDocumentoLookUpEdit.Properties.DataSource = dsTiposDocumentos.HeaderTable
                    Me.TipoDocumentoLookUpEdit.Properties.DisplayMember = "Description"
                    Me.TipoDocumentoLookUpEdit.Properties.ValueMember = "TypeDocument"
                End If
            End If

            ' Without company data the form cannot continue. It offers to open the company book
            ' editor, then closes and disposes itself whether or not the user agrees, and Exit Sub
            ' also skips TaskImportXML.
            If CompanyInfo Is Nothing Then
                Dim dialogResult As DialogResult = MessageBox.Show(String.Format("Configure los datos de la compañia antes de continuar.{0}¿Abrir configuración?", vbNewLine), "", MessageBoxButtons.YesNo, MessageBoxIcon.Information)
                If dialogResult = Windows.Forms.DialogResult.Yes Then

                    Dim Book As CLS_BookInfo = New CLS_BookInfo
                    Book = clsBook.GetBook("eFact_CompanyInfo")

                    Using xEBC110014 As New LORVAVEX.MINETRA.WinForms.eBook.xEBC110014
                        With xEBC110014
                            .BookID = Book.ID
                            .ShowDialog()
                        End With
                    End Using

                End If
                Me.Close()
                Me.Dispose()
                Exit Sub
            End If

            RFCTextEdit.Text = CompanyInfo.RFC
        Catch ex As Exception
            MessageBox.Show(ex.Message(), "", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try

        ' bEnableEvents is cleared while the options load so that other handlers guarded by it do
        ' nothing. The Finally block sets both flags back to True, so bStart blocks re-entry only
        ' while this block runs.
        If bStart Then
            bStart = False
            If bEnableEvents Then
                Try
                    bEnableEvents = False
                    Me.Cursor = Cursors.WaitCursor
                    SetProgramMessage("Cargando módulo.")

                    FormNameBarStaticItem.Caption = Me.Name

                    LoadImportOptions()

                Catch ex As Exception
                    MessageBox.Show(ex.Message & vbNewLine & ex.StackTrace(), "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Finally
                    bStart = True
                    bEnableEvents = True
                    SetProgramMessage("")
                    Me.Cursor = Cursors.Default
                End Try
            End If
        End If

        ' This runs on every load that gets past the company check, even when the guarded block
        ' above was skipped.
        TaskImportXML()
    End Sub

    Private Sub PreviewBarButtonItem_ItemClick(ByVal sender As Object, _
                                               ByVal e As DevExpress.XtraBars.ItemClickEventArgs) _
    Handles PreviewBarButtonItem.ItemClick
        ValidatedFilesGridControl.ShowPrintPreview()
    End Sub

    Private Sub ExcelBarButtonItem_ItemClick(ByVal sender As Object, _
                                             ByVal e As DevExpress.XtraBars.ItemClickEventArgs) _
    Handles ExcelBarButtonItem.ItemClick
        CLS_Excel.ExportAndOpenExcelFile(ValidatedFilesGridControl)
    End Sub

    ''' <summary>
    ''' Rows whose IsValid text is "2" get a salmon-to-seashell background. Negative handles, which
    ''' are not data rows, and empty or DBNull values keep the default style.
    ''' </summary>
    Private Sub RowStryle(ByVal sender As Object, ByVal e As DevExpress.XtraGrid.Views.Grid.RowStyleEventArgs) Handles ValidateFiles1GridView.RowStyle
        Try
            If e.RowHandle >= 0 Then
                If IsDBNull(ValidateFiles1GridView.GetRowCellValue(e.RowHandle, ValidateFiles1GridView.Columns("IsValid"))) = False Then
                    Dim strIsvalid As String = CStr(ValidateFiles1GridView.GetRowCellValue(e.RowHandle, ValidateFiles1GridView.Columns("IsValid")))
                    If Not String.IsNullOrEmpty(strIsvalid) AndAlso strIsvalid = "2" Then
                        e.Appearance.BackColor = Color.Salmon
                        e.Appearance.BackColor2 = Color.SeaShell
                    End If
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message & vbNewLine & ex.StackTrace(), "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

    ''' <summary>
    ''' Each failed check leaves with Exit Sub inside the Try, so the Finally block still restores
    ''' the cursor and bEnableEvents.
    ''' </summary>
    Private Sub ImportDayBarButtonItem_ItemClick(ByVal sender As Object, _
                                                      ByVal e As DevExpress.XtraBars.ItemClickEventArgs) _
        Handles ImportDayBarButtonItem.ItemClick

        Try
            If bEnableEvents Then
                bEnableEvents = False
                Me.Cursor = Cursors.WaitCursor
            End If

            If String.IsNullOrEmpty(FiniTextEdit.EditValue) OrElse String.IsNullOrEmpty(FfinTextEdit.EditValue) Then
                MessageBox.Show("Debe especificar las fechas", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If

            If String.IsNullOrEmpty(RFCTextEdit.EditValue) Then
                MessageBox.Show("No se encontró un RFC válido", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If

            If String.IsNullOrEmpty(TipoDocumentoLookUpEdit.EditValue) Then
                MessageBox.Show("Especifique el tipo de documento", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If

            ' A second click while a run is active is ignored, because RunWorkerAsync throws when
            ' the worker is already busy.
            If WSBackgroundWorker.IsBusy Then
                Exit Sub
            End If

            ' Each run starts with an empty table, which drops the previous results.
            ' ImportDocument adds its rows to whatever table the grid is bound to.
            m_DataSource = CreateSourceTable()

            ValidatedFilesGridControl.DataSource = m_DataSource
            ' The date and document-type inputs are locked so the range cannot change while the
            ' worker runs.
            FiniTextEdit.ReadOnly = True
            FfinTextEdit.ReadOnly = True
            TipoDocumentoLookUpEdit.ReadOnly = True


            maxInsert = 0

            ' Cancellation support must be on for CancelAsync to be allowed, and progress
            ' reporting must be on for ReportProgress to be allowed.
            WSBackgroundWorker.WorkerSupportsCancellation = True
            WSBackgroundWorker.WorkerReportsProgress = True
            WSBackgroundWorker.RunWorkerAsync()
        Catch ex As Exception
            MessageBox.Show(String.Format("ImportarBarButtonItem_ItemClick: {0}", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            Me.Cursor = Cursors.Default
            bEnableEvents = True
        End Try
    End Sub

    Private Sub CancelBarButtonItem_ItemClick(ByVal sender As Object, _
                                              ByVal e As DevExpress.XtraBars.ItemClickEventArgs) _
    Handles CancelBarButtonItem.ItemClick
        SetProgramMessage("Deteniendo proceso...")
        ' CancelAsync only raises the CancellationPending flag. The work stops only where the
        ' worker's own code checks that flag.
        WSBackgroundWorker.CancelAsync()
    End Sub

    Private Sub WSBarButtonItem_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles WSBarButtonItem.ItemClick

        Try
            Dim frmIntegrationWS_n1 As New MonitorConfigForm
            Call frmIntegrationWS_n1.ShowDialog()
        Catch ex As Exception
            MessageBox.Show(String.Format("WSBarButtonItem_ItemClick: {0}", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    Private Sub ComprobanteImportForm_Closing(ByVal sender As Object, _
                                ByVal e As System.ComponentModel.CancelEventArgs) _
    Handles Me.Closing
        Try
        Catch ex As Threading.ThreadAbortException
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Builds the 29-column results table. Every column is created without a type, so each one
    ''' holds strings. That is why RowStryle compares IsValid to the text "2".
    ''' </summary>
    Private Function CreateSourceTable() As DataTable

        Dim table As DataTable = New DataTable
        Dim colDesc() As String = {
            "FechaFacturacion",
            "FechaTimbrado",
            "IsValid",
            "Origen",
            "UUID",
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
            "IdgMaestra"
            }

        For Each filedCount As String In colDesc
            Dim column As DataColumn = New DataColumn(filedCount)
            table.Columns.Add(column)
        Next


        Return table
    End Function

    ''' <summary>
    ''' The grid's bound table is passed in, and the returned row is added to that same table, so
    ''' the row must have that table's schema. The grid must already be bound to a DataTable from
    ''' CreateSourceTable, or TryCast yields Nothing and the Rows.Add call fails.
    ''' </summary>
    Public Function ImportDocument(ByVal GeneralConfigInfo As CLS_GeneralConfigInfo, _
                                    ByVal FilePath As String, _
                                    ByRef BitacoraInfo As CLS_BitacoraInfo) As DataRow

        Dim bal As New CLS_IoXMLBAL
        Dim row As DataRow

        row = bal.GetXmlFileInfo(GeneralConfigInfo.TipoFecha, _
                                 FilePath, _
                                 String.Empty, _
                                 TryCast(ValidatedFilesGridControl.DataSource, DataTable),
                                 BitacoraInfo,
                                 False)

        TryCast(ValidatedFilesGridControl.DataSource, DataTable).Rows.Add(row)

        ' This is overwritten on every file, so after a batch it holds the foreign-trade
        ' complement of the last imported file only.
        ComplementoComercioExterior = bal.ComplementoComercioExteriorInfoFile
        ' Pumps the message queue so the grid can repaint between files.
        Call Application.DoEvents()

        Return row
    End Function

    Private Sub LoadImportOptions()

        ' Reloads the general configuration and rebinds an empty results table. If no
        ' configuration is found, the check boxes keep their designer values.
        generalConfigBAL = New CLS_GeneralConfigBAL

        generalConfigInfo = generalConfigBAL.GetGeneralConfig()

        m_DataSource = CreateSourceTable()

        ValidatedFilesGridControl.DataSource = m_DataSource

        If Not generalConfigInfo Is Nothing Then
            With generalConfigInfo
                ' Each option falls back to False when its stored value is DBNull.
                ClienteCheckEdit.Checked = IIf(Not IsDBNull(.AutoImportClient), .AutoImportClient, False)
                ProveedorCheckEdit.Checked = IIf(Not IsDBNull(.AutoImportSupplier), .AutoImportSupplier, False)
                TrabajadorCheckEdit.Checked = IIf(Not IsDBNull(.AutoImportTrabajador), .AutoImportTrabajador, False)
                ProductoCheckEdit.Checked = IIf(Not IsDBNull(.AutoImportProducts), .AutoImportProducts, False)
                ProdProveedorCheckEdit.Checked = IIf(Not IsDBNull(.AutoImportSupplierProducts), .AutoImportSupplierProducts, False)
                ProdTrabajadorCheckEdit.Checked = IIf(Not IsDBNull(.AutoImportTrabajadorProducts), .AutoImportTrabajadorProducts, False)
                ChkEValidaEstatusSAT.Checked = IIf(Not IsDBNull(.ValidarEstatusSAT), .ValidarEstatusSAT, False)
            End With
        End If

        RibbonPageGroup2.Visible = True
    End Sub

    ''' <summary>
    ''' Picks target databases by matching the row's issuer and receiver RFCs against the registered
    ''' companies. The global connection string is swapped for each import and always put back in
    ''' Finally, even if Import throws.
    ''' </summary>
    Private Sub ImportComprobante(ByVal Row As DataRow, _
                                  ByVal BitacoraInfo As CLS_BitacoraInfo)

        Dim SystemConnStr As String

        SystemConnStr = CONFIG.SystemConnectionString

        Dim BAL As New CLS_ComConBAL
        Dim lstEmpresas As New List(Of CLS_CompConInfo)
        Dim Cconn As String = ""
        Dim Rconn As String = ""

        lstEmpresas = BAL.getEntityObjects

        ' The loop does not stop at the first match, so if an RFC is registered more than once,
        ' the last matching entry wins.
        For Each i As CLS_CompConInfo In lstEmpresas
            If i.RFC = Row.Item("RFCEmisor") Then
                Cconn = i.Conn
            End If
            If i.RFC = Row.Item("RFCReceptor") Then
                Rconn = i.Conn
            End If
        Next

        Try
            ' When neither party is registered, the record is imported once into the current
            ' system connection.
            If Cconn = "" AndAlso Rconn = "" Then
                Import(Row, BitacoraInfo)
            End If
            ' Each matched side imports separately. A record whose issuer and receiver are both
            ' registered in different databases is imported twice, once per database.
            If Cconn <> "" Then
                CONFIG.SystemConnectionString = Cconn
                Import(Row, BitacoraInfo)
            End If
            ' When both parties share one connection, this check skips the second import. For
            ' example, issuer and receiver both on db1 gives Cconn = Rconn = db1, so only one
            ' import runs.
            If Rconn <> "" AndAlso Rconn <> Cconn Then
                CONFIG.SystemConnectionString = Rconn
                Import(Row, BitacoraInfo)
            End If
        Finally
            CONFIG.SystemConnectionString = SystemConnStr
        End Try
    End Sub


End Class
End Namespace
