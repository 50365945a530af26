' Loads supplier invoices, payments and foreign-trade customs entries for a year and month, builds
' the DIOT summary table from them, exports it to an Excel workbook, and downloads the XML or PDF
' of invoices selected in the grid. Most methods report progress through Callback.FireEvent with
' StepCustom codes such as LOAD, SHOWSPLASH, UPDATE, UPDATECOMERCIO, UPDATEDIOT, UNCHECK, FINISHED
' and ERROR, and turn caught exceptions into ERROR events rather than rethrowing them. The methods
' share form fields: the "pagos" load fills dtFacturasDiot and dsComercioExterior, the "DIOT" load
' reads both to append rows to dtDiot, and SaveExcel writes dtDiot and Period to the sheet. So a
' "pagos" load has to run before a "DIOT" load.
Imports DevExpress.Utils
Imports DevExpress.XtraGrid.Views.Grid
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks
Imports LORVAVEX.MINETRA.Satelites.Guardata.Classes
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.DIOT
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects.DIOT
Imports LORVAVEX.MINETRA.WinForms
Imports LORVAVEX.MINETRA.WinForms.Common.Classes
Imports LORVAVEX.MINETRA.WinForms.eBook
Imports LORVAVEX.EVRERA.BackgroundTask
Imports LORVAVEX.EVRERA.BusinessLayer
Imports LORVAVEX.EVRERA.[GLOBAL]
Imports SpreadsheetGear
Imports System.IO
Imports System.Threading

Namespace Forms.DIOT
    Partial Public Class DiotReportForm2
        Inherits eBookGeneralRibbonForm

#Region "Global Declarations"

#End Region

#Region "Excel"

        ''' <summary>
        ''' Writes Period and the rows of dtDiot into a copy of the embedded DIOT template and saves
        ''' it to FilePath, optionally opening it afterwards. Failures are reported as an ERROR
        ''' event prefixed with "SaveExcel:" and are not rethrown.
        ''' </summary>
        Private Sub SaveExcel(ByVal FilePath As String, ByVal OpenFile As Boolean)
            Try
                ' FileInfo resolves these relative paths against the process's current directory,
                ' so the template and the Temp folder sit under whatever directory is current when
                ' the export runs.
                Dim TemplateFilePath As String = New FileInfo("Temp/TemplateDIOT.xls").FullName
                Dim FolderName = New FileInfo("Temp/").FullName

                Callback.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "LOAD"})
                Callback.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "SHOWSPLASH",
                                                                        .MssgGral = "Por favor, espere un momento...",
                                                                        .MssgDet = "Exportando registros"})

                ' Makes sure the Temp folder exists before the template is written into it;
                ' CreateDirectory leaves an existing folder untouched.
                If Not System.IO.File.Exists(FolderName) Then
                    System.IO.Directory.CreateDirectory(FolderName)
                End If

                ' The template is written from the embedded resource whenever it is absent from
                ' disk. Because the template is deleted at the end of every successful export,
                ' each export normally writes a fresh copy.
                If Not System.IO.File.Exists(TemplateFilePath) Then
                    LORVAVEX.MINETRA.WinForms.Common.Classes.CLS_FileAccess.WriteFile(TemplateFilePath, My.Resources.TemplateDIOT)
                End If

                Dim wktemplate = Factory.GetWorkbook(TemplateFilePath)
                Dim wstemplate = wktemplate.Worksheets.Item(0)

                ' C3 is the cell in the template that holds the reporting period.
                Dim rngPeriodo = wstemplate.Cells.Item("C3")
                rngPeriodo.Value = Period

                Dim rngDetails = wstemplate.Cells.Item("A6")
                ' Data starts at A6 with no header row, so the template's own headers above it
                ' stay in place. The column order of dtDiot decides which sheet column each value
                ' lands in.
                rngDetails.CopyFromDataTable(dtDiot, SpreadsheetGear.Data.SetDataFlags.NoColumnHeaders)
                wstemplate.UsedRange.Columns.AutoFit()
                ' Excel8 saves the workbook in the binary .xls format, which matches the
                ' template's extension.
                wktemplate.SaveAs(FilePath, FileFormat.Excel8)

                'Open Excel File
                If (OpenFile = True) Then
                    LORVAVEX.MINETRA.WinForms.Common.Classes.CLS_Excel.OpenExcelFile(FilePath)
                End If

                ' FINISHED is fired before the template cleanup, so a failure to delete the
                ' template never reaches the user.
                Callback.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "FINISHED",
                                                                        .MssgGral = "Archivo guardado correctamente"})

                ' Failures while deleting the template are swallowed so that a saved export is not
                ' reported as an error.
                Try
                    If System.IO.File.Exists(TemplateFilePath) Then
                        File.Delete(TemplateFilePath)
                    End If
                Catch ex As Exception
                End Try
            Catch ex As Exception
                Callback.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "ERROR",
                                                                        .MssgError = $"SaveExcel: {ex.Message}"})
            End Try
        End Sub

#End Region

#Region "Private Methods"


        ''' <summary>
        ''' Accion chooses the work. "pagos" loads payments, invoices and the customs entries and
        ''' pushes them to the grids. "DIOT" builds the DIOT rows from the invoices and customs
        ''' entries marked Aplica. Any other value only shows the splash and fires FINISHED.
        ''' </summary>
        Private Sub LoadData(ByVal Year As Integer, ByVal Month As Integer, ByVal Accion As String)
            Try
                Callback.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "LOAD"})
                Callback.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "SHOWSPLASH",
                                                                        .MssgGral = "Por favor, espere un momento...",
                                                                        .MssgDet = "Obteniendo información de proveedores"})
                ' The month is not zero-padded, so month 3 produces "_3_" in the name, followed by
                ' the company RFC.
                FileName = $"{Year}_{Month}_{CompaniaInfo.Rfc}"
                ' The report data set is replaced on every call, including for "DIOT", which adds
                ' no tables to it.
                _reportDataSet = New DataSet

                If Accion = "pagos" Then
                    Dim dt = DIOT_BAL.GetPagos(Year, Month, configInfo.configGeneral.OriginCFDI)
                    dtFacturasDiot = DIOT_BAL.GetFacturas(Year, Month, configInfo.configGeneral.OriginCFDI)
                    ' The validator runs on the invoice table before it is added to the data set
                    ' and sent to the invoice grid.
                    DIOT_BAL.ValidadorFacturas(dtFacturasDiot)
                    ' The invoice table is added first, so Tables(0) in the UPDATE event below is
                    ' the invoice table and not the payments.
                    _reportDataSet.Tables.Add(dtFacturasDiot)
                    _reportDataSet.Tables.Add(dt)
                    Callback.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "UPDATE",
                                                                        .TableValue = _reportDataSet.Tables(0)})

                    ' The same query is asked for two partida kinds, the customs entries
                    ' themselves and their VAT lines, which then become a parent and child pair.
                    Dim PartidasdtPedimentos As DataTable = DIOT_BAL.GetReportePartidasPedimentos(Year, Month, "PEDIMENTOS")
                    Dim PartidasdtIVA As DataTable = DIOT_BAL.GetReportePartidasPedimentos(Year, Month, "IVA")
                    dsComercioExterior = New DataSet()
                    dsComercioExterior.Tables.Add(PartidasdtPedimentos)
                    dsComercioExterior.Tables.Add(PartidasdtIVA)
                    ' The relation links customs entries to VAT lines by Clave. Passing False
                    ' creates no constraints, so VAT rows whose Clave has no matching entry do not
                    ' raise an error.
                    _ivaRelation = New DataRelation("IVASCE", PartidasdtPedimentos.Columns("Clave"), PartidasdtIVA.Columns("Clave"), False)
                    dsComercioExterior.Relations.Add(_ivaRelation)
                    Callback.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "UPDATECOMERCIO",
                                                                            .TableValue = dsComercioExterior.Tables(0)})
                ElseIf Accion = "DIOT" Then
                    LoadTable()
                    ' Only invoices whose Aplica column is true feed the DIOT. dtFacturasDiot is
                    ' the table filled by an earlier "pagos" load.
                    Dim rows = dtFacturasDiot.Select("Aplica = True")
                    Dim CopiedTable As DataTable = Nothing
                    ' A non-zero Length converts to True here, so the block runs only when at
                    ' least one applicable invoice exists.
                    If rows IsNot Nothing AndAlso rows.Length Then
                        CopiedTable = rows.CopyToDataTable()
                        rows = Nothing
                        ' Groups the applicable invoices by issuer RFC and keeps only the key,
                        ' which yields one entry per distinct supplier RFC. Each entry becomes one
                        ' DIOT row.
                        Dim datatableGrouped = CopiedTable.AsEnumerable().GroupBy(Function(e) New With {.RFC = e("RFCEMISOR")}.RFC,
                                                                                  Function(e) e,
                                                                                  Function(rfcKey, groupRows) New With {.RfcKey = rfcKey, .Rows = groupRows}).Select(Function(e) New With {.RFC = e.RfcKey.ToString()})
                        Dim dataGrouped As DataTable = DIOT_BAL.ConvertToDataTable(datatableGrouped)

                        Dim RowFound() As DataRow


                        For Each dr As DataRow In dataGrouped.Rows
                            ' Every supplier row gets third-party type "04" and operation type
                            ' "85", and then its tax columns are accumulated from that supplier's
                            ' invoices.
                            Dim NewRow As DataRow = dtDiot.NewRow()
                            NewRow("RFC") = dr("RFC")
                            NewRow("TIPOTERCERO") = "04"
                            NewRow("TIPOOPERACION") = "85"
                            ' Single quotes in the RFC are doubled so the Select filter stays a
                            ' valid string literal; O'X becomes 'O''X'.
                            RowFound = CopiedTable.Select($"RFCEMISOR = '{dr("RFC").ToString().Replace("'", "''")}'")
                            For Each drowfact As DataRow In RowFound
                                For Each n As String In ColumnsDIOTIImpuestos
                                    ' Tax columns missing from the invoice table are skipped, and
                                    ' that column stays empty on the DIOT row.
                                    If Not CopiedTable.Columns.Contains(n.ToUpper) Then
                                        Continue For

                                    End If
                                    Dim SumaColumnsDiot As Decimal = 0.00000
                                    Dim SumaFactura As Decimal = 0.00000

                                    ' DBNull and empty values count as 0 for both the running
                                    ' total and the invoice amount.
                                    If NewRow(n.ToUpper) IsNot DBNull.Value AndAlso Not String.IsNullOrEmpty(NewRow(n.ToUpper)) Then
                                        SumaColumnsDiot = Convert.ToDecimal(NewRow(n.ToUpper))
                                    End If

                                    If drowfact(n.ToUpper) IsNot DBNull.Value AndAlso Not String.IsNullOrEmpty(drowfact(n.ToUpper)) Then
                                        SumaFactura = Convert.ToDecimal(drowfact(n.ToUpper))
                                    End If

                                    Dim SumarX2 As Decimal = SumaColumnsDiot + SumaFactura

                                    ' A column is written only when the running sum is positive.
                                    ' For example, 100 already on the row plus an invoice amount
                                    ' of 50 stores 150, while 100 plus -200 gives -100, which is
                                    ' not stored, so the row keeps 100.
                                    If SumarX2 > 0 Then
                                        NewRow(n.ToUpper) = SumarX2
                                    End If
                                Next
                            Next
                            dtDiot.Rows.Add(NewRow)
                        Next

                        'Partidas Pedimentos CE
                        rows = dsComercioExterior.Tables(0).Select("Aplica = True")
                        If rows IsNot Nothing AndAlso rows.Length > 0 Then
                            For Each dr As DataRow In rows
                                ' The same country code fills both country of residence and
                                ' nationality.
                                Dim CodigoPais As String = DIOT_BAL.GetCountryCode(dr("PaisFacturacion"))
                                Dim NewRow As DataRow = dtDiot.NewRow()
                                NewRow("TIPOTERCERO") = "04"
                                NewRow("TIPOOPERACION") = "85"
                                NewRow("IDFISCAL") = dr("IndentFiscalProveedor")
                                NewRow("NOMBREEXTRANJERO") = dr("ProveedorMercancia")
                                NewRow("PAISRESIDENCIA") = CodigoPais
                                NewRow("NACIONALIDAD") = CodigoPais
                                ' The base value of the 16% acts is derived back from the import
                                ' VAT. An IvaImportacion of 1600 gives 1600 / 0.16 = 10000.
                                NewRow("VALORACTOSBYS16%") = Convert.ToDecimal(dr("IvaImportacion")) / 0.16
                                dtDiot.Rows.Add(NewRow)
                            Next
                        End If
                    Else
                        ' When no invoice applies, this FINISHED message is shown, but UPDATEDIOT
                        ' and the final FINISHED still fire, so the grid receives dtDiot unchanged
                        ' by this call.
                        Callback.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "FINISHED",
                                                                        .MssgGral = "No se encontrarón Facturas validas para generar el reporte"})
                    End If
                    Callback.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "UPDATEDIOT",
                                                                        .TableValue = dtDiot})
                End If
                ' Fired for every Accion value that completes without an exception, after any
                ' branch-specific FINISHED.
                Callback.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "FINISHED"})
            Catch ex As Exception
                Callback.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "ERROR",
                                                                        .MssgError = $"LoadData: {ex.Message}"})
            End Try
        End Sub


        ''' <summary>
        ''' Makes sure every name in ColumnsDIOT exists as an upper-case column and moves it to the
        ''' ordinal matching its position in the array, so the table's column order follows
        ''' ColumnsDIOT. Columns it adds get the DataTable default type of String.
        ''' </summary>
        Private Function FixTable(ByVal DiotTable As DataTable) As DataTable
            Try
                For n As Integer = 0 To ColumnsDIOT.Length - 1
                    If Not DiotTable.Columns.Contains(ColumnsDIOT(n).ToUpper) Then
                        DiotTable.Columns.Add(ColumnsDIOT(n).ToUpper)
                    End If
                    DiotTable.Columns(ColumnsDIOT(n).ToUpper).SetOrdinal(n)
                Next

                ' Formats each tax column in the DIOT grid as currency with no decimals and adds a
                ' sum footer shown with the culture's default currency decimals. This assumes the
                ' grid already has a column for each tax name, because indexing a missing one
                ' fails.
                For Each col As String In ColumnsDIOTIImpuestos
                    DIOTGridView.Columns(col.ToUpper).DisplayFormat.FormatString = "C0"
                    DIOTGridView.Columns(col.ToUpper).DisplayFormat.FormatType = FormatType.Custom
                    DIOTGridView.Columns(col.ToUpper).SummaryItem.SummaryType = DevExpress.Data.SummaryItemType.Sum
                    DIOTGridView.Columns(col.ToUpper).SummaryItem.DisplayFormat = "{0:C}"
                Next

                Return DiotTable
            Catch ex As Exception
                ' Rethrows with a "FixTable:" prefix, so unlike the loaders this method leaves
                ' error handling to its caller.
                Throw New Exception($"FixTable: {ex.Message}")
            End Try
        End Function

        ''' <summary>
        ''' Sets or clears the validity flag on the selected invoice rows. It reads the grid
        ''' selection on the calling thread and hands the change to a new thread through
        ''' Callback.RunMethod.
        ''' </summary>
        Private Sub IsValid(ByVal value As Boolean)
            Try
                ' With no invoices loaded, the user gets a message and no thread is created.
                If (dtFacturasDiot Is Nothing OrElse dtFacturasDiot.Rows.Count <= 0) Then
                    MessageBox.Show($"No se encontrarón registros", "Information", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Return
                End If

                ' The selected handles are captured here before the thread starts, so the worker
                ' uses the selection as it was at the moment of the call.
                Dim selected = FacturasGridView.GetSelectedRows()
                Dim applyThread = New Thread(Sub()
                                                 ApplyChange(selected, value)
                                             End Sub)
                Callback.RunMethod(applyThread)
            Catch ex As Exception
                MessageBox.Show($"IsValid: {ex.Message}", "Information", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End Try
        End Sub

        ''' <summary>
        ''' Fires one UNCHECK event per selected row handle, carrying the handle and the new value.
        ''' The change itself is applied by whatever handles that event.
        ''' </summary>
        Private Sub ApplyChange(ByVal selected() As Integer, ByVal value As Boolean)
            Try
                Dim iteration = 1
                ' A non-zero Length converts to True. An empty or missing selection produces only
                ' the "select at least one record" message.
                If selected IsNot Nothing AndAlso selected.Length Then
                    Callback.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "LOAD"})
                    For Each rowHandle As Integer In selected
                        ' A failure on one row is written to the console and the loop continues
                        ' with the next handle.
                        Try
                            Callback.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "SHOWSPLASH",
                                                                                    .MssgGral = "Por favor, espere un momento...",
                                                                                    .MssgDet = $"Aplicando cambios: {iteration} de {selected.Length}"})
                            Callback.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "UNCHECK",
                                                                                    .IntValue = rowHandle,
                                                                                    .BoolValue = value})
                        Catch ex As Exception
                            Console.WriteLine(ex.Message)
                        End Try
                        iteration += 1
                    Next
                    Callback.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "FINISHED",
                                                                            .MssgGral = "Proceso Finalizado"})
                Else
                    Callback.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "FINISHED",
                                                                            .MssgGral = "Debe seleccionar por lo menos un registro"})
                End If
            Catch ex As Exception
                Callback.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "ERROR",
                                                                        .MssgError = $"ApplyChange: {ex.Message}"})
            End Try
        End Sub



        ''' <summary>
        ''' Saves the CFDI XML of each selected non-group row as {UUID}.xml in DirectoryXML. The XML
        ''' comes from the gMaestra store when OriginCFDI equals defaultOrigin and from DIOT_BAL
        ''' otherwise.
        ''' </summary>
        Private Sub DownloadXML(ByVal selected() As Integer, ByVal DirectoryXML As String)
            Try
                Callback.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "LOAD"})

                ' The counter starts at 0 and is incremented for group rows too, so the first
                ' message reads "0 of N".
                Dim iteration = 0
                For Each rowHandle As Integer In selected
                    If Not FacturasGridView.IsGroupRow(rowHandle) Then
                        Dim id As String = FacturasGridView.GetRowCellValue(rowHandle, "UUID").ToString().Trim()
                        Callback.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "SHOWSPLASH",
                                                                                        .MssgGral = $"Descargando PDF: {iteration} de {selected.Length}",
                                                                                        .MssgDet = $"{id}"})

                        ' Rows with a blank UUID are skipped without any message.
                        If Not String.IsNullOrWhiteSpace(id) Then
                            Dim gMaestra = New CLS_gMaestraInfo
                            Dim BAL = New CLS_gMaestraBAL
                            If configInfo.configGeneral.OriginCFDI = defaultOrigin Then
                                gMaestra.XML = BAL.GetXML(id)
                            Else
                                gMaestra.XML = DIOT_BAL.getXMLAuditaNet(id)
                            End If
                            ' A missing or blank XML throws. Because the catch sits outside the
                            ' loop, the remaining selected rows are not processed.
                            If String.IsNullOrEmpty(gMaestra.XML) OrElse String.Compare(gMaestra.XML.Trim(), String.Empty, True) = 0 Then
                                Throw New Exception($"El registro seleccionado no contiene el XML. " &
                                                    $"Algunas ocaciones el SAT no regresa el XML verifique el UUID seleccionado en el portal de contribuyente del SAT: {id}")
                            End If
                            ' The XML is parsed before it is saved, so malformed content also ends
                            ' the loop with an ERROR event. Save overwrites any existing file of
                            ' the same name.
                            Dim doc = New Xml.XmlDocument
                            doc.LoadXml(gMaestra.XML)
                            doc.Save(Path.Combine(DirectoryXML, $"{id}.xml"))
                        End If
                    End If
                    iteration += 1
                Next

                Callback.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "FINISHED",
                                                                            .MssgGral = "Proceso Finalizado"})
            Catch ex As Exception
                Callback.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "ERROR",
                                                                        .MssgError = $"DownloadXML: {ex.Message}"})
            End Try
        End Sub

        ''' <summary>
        ''' Exports the PDFs of the selected invoices in one of two ways. For the default origin,
        ''' each one is rendered from a Crystal report into a folder the user picks. For any other
        ''' origin, the UUIDs are handed in one batch to the EXPORTARPDF menu option.
        ''' </summary>
        Private Sub DownloadPDF(ByVal selected() As Integer)
            Try
                Callback.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "LOAD"})

                Dim iteration = 1
                If configInfo.configGeneral.OriginCFDI = defaultOrigin Then
                    Dim BAL As New CLS_ReportBAL
                    Dim Bal2 As New CLS_gMaestraBAL
                    Dim ReportInfo As CLS_ReportInfo
                    Dim pathfolder As String

                    ' A missing or empty selection returns here after LOAD has already fired, so
                    ' no FINISHED or ERROR event follows.
                    If selected Is Nothing Then
                        Return
                    End If

                    If selected.Length <= 0 Then
                        Return
                    End If

                    pathfolder = CLS_Directory.SelectPath
                    For Each rowHandle As Integer In selected

                        If Not FacturasGridView.IsGroupRow(rowHandle) Then
                            Dim uuid As String = FacturasGridView.GetRowCellValue(rowHandle, "UUID").ToString().Trim()
                            Callback.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "SHOWSPLASH",
                                                                                        .MssgGral = $"Descargando PDF: {iteration} de {selected.Length}",
                                                                                        .MssgDet = $"{uuid}"})

                            If Not String.IsNullOrWhiteSpace(uuid) Then
                                Dim gMaestra = Bal2.GetEntityObjectsByUUID(uuid)
                                ' Payroll receipts use the GetRecibos report and every other
                                ' origin uses GetComprobantes.
                                If String.Compare(gMaestra.Origen, "Recibos de Nómina") = 0 Then
                                    ReportInfo = BAL.GetReport("GetRecibos")
                                Else
                                    ReportInfo = BAL.GetReport("GetComprobantes")
                                End If

                                Dim pdfFilePath = Path.Combine(pathfolder, $"{gMaestra.uuid}.pdf")
                                ' When the report is not found or has no positive Id, the row is
                                ' skipped silently and no PDF is written.
                                If ReportInfo IsNot Nothing AndAlso ReportInfo.Id > 0 Then
                                    Dim RPTPath = BAL.GetRPTFilePath(Path.Combine(Application.StartupPath, "RPT"), ReportInfo.Id)

                                    'PARAMETER
                                    Dim Parameters = New Hashtable()
                                    ' The report receives a single record id through its
                                    ' @gMaestraIds parameter.
                                    Parameters.Add("@gMaestraIds", gMaestra.ID.ToString())

                                    'LOAD 
                                    Dim rptDocument = eBook.CLS_Report.LoadRPT(RPTPath, Parameters, CONFIG.SystemConnectionString)
                                    ' The Finally block closes and disposes the report even if the
                                    ' export throws, and the exception then ends the loop through
                                    ' the outer catch.
                                    Try
                                        With rptDocument
                                            .ExportToDisk(CrystalDecisions.Shared.ExportFormatType.PortableDocFormat, pdfFilePath)
                                        End With
                                    Finally
                                        rptDocument.Close()
                                        rptDocument.Dispose()
                                    End Try
                                End If

                            End If
                        End If
                        iteration += 1
                    Next
                    Callback.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "FINISHED",
                                                                            .MssgGral = "Proceso Finalizado"})
                Else
                    Callback.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "SHOWSPLASH",
                                                                        .MssgGral = "Por favor, espere un momento...",
                                                                        .MssgDet = $"Obteniendo Documentos a Exportar"})
                    ' Builds a comma-separated UUID list from the non-group rows. Despite its
                    ' name, RowHandles holds UUIDs and not grid handles.
                    Dim RowHandles = String.Empty
                    For Each rowHandle As Integer In selected
                        If FacturasGridView.IsGroupRow(rowHandle) Then
                            Continue For
                        End If
                        Dim uuid As String = FacturasGridView.GetRowCellValue(rowHandle, "UUID").ToString().Trim()
                        RowHandles += $"{uuid},"
                    Next
                    ' Drops the trailing comma, so "A,B," becomes "A,B".
                    If RowHandles.Length > 0 Then
                        RowHandles = RowHandles.Remove(RowHandles.Length - 1, 1)
                    End If
                    ' When only group rows were selected, the list is empty and no export runs,
                    ' but FINISHED still fires.
                    If Not String.IsNullOrEmpty(RowHandles) Then
                        Dim parameters = New List(Of String)
                        parameters.Add(RowHandles)
                        If configInfo.configGeneral.OriginCFDI = defaultOrigin Then
                            parameters.Add(1)
                        Else
                            parameters.Add(0)
                        End If
                        ' The menu option receives the UUID list first and an origin flag of 1 or
                        ' 0 second.
                        Dim menuOption As New CLS_MenuOption("EXPORTARPDF")
                        menuOption.ParameterList = parameters
                        Callback.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "SHOWSPLASH",
                                                                                .MssgGral = "Por favor, espere un momento...",
                                                                                .MssgDet = $"Descargando PDF"})
                        menuOption.PerformOption()
                    End If

                    Callback.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "FINISHED"})
                End If
            Catch ex As Exception
                Callback.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "ERROR",
                                                                        .MssgError = $"DownloadPDF: {ex.Message}"})
            End Try

        End Sub

#End Region

    End Class

End Namespace
