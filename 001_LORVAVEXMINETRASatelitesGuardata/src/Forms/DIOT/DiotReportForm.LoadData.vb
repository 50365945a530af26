' Loads and totals supplier invoice data for the DIOT report, and exports selected invoices as XML
' or PDF files. Progress and results go out through Callback.FireEvent step messages such as LOAD,
' SHOWSPLASH, UPDATE, FINISHED and ERROR. LoadData runs in two passes chosen by Accion. The
' "pagos" pass fills the shared fields dtFacturasDiot and dsComercioExterior, and the "DIOT" pass
' later reads those fields to build dtDiot rows, so "pagos" has to run first. FixTable orders the
' DIOT columns and sets currency formats on DIOTGridView, while the remaining methods act on row
' handles taken from FacturasGridView.
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.DIOT
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer
Imports LORVAVEX.EVRERA.BackgroundTask
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks
Imports LORVAVEX.EVRERA.GLOBAL
Imports LORVAVEX.MINETRA.eBook.GeneralLedger.BusSystem
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects.DIOT
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects
Imports DevExpress.XtraGrid.Views.Grid
Imports System.Threading


Namespace Forms.DIOT
Partial Public Class DiotReportForm
    Inherits WinForms.eBookGeneralRibbonForm


    ''' <summary>
    ''' Builds report data for one period, in one of two modes chosen by Accion. "pagos" loads
    ''' invoices, payments and pedimento data, and "DIOT" aggregates the already loaded invoices
    ''' into dtDiot. Any other value of Accion loads nothing but still sets FileName and a new empty
    ''' ds before sending FINISHED.
    ''' </summary>
    Private Sub LoadData(ByVal Year As Integer, _
                         ByVal Month As Integer, _
                         ByVal Accion As String)
        ' Any exception in either mode is reported as an ERROR step prefixed with "LoadData:", and
        ' the final FINISHED step is then not sent.
        Try
            Callback.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "LOAD"})
            Callback.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "SHOWSPLASH", _
                                                                    .MssgGral = "Por favor, espere un momento...", _
                                                                    .MssgDet = "Obteniendo información de proveedores"})
            ' The month is written without padding, so month 7 of year Y gives "Y_7_" followed by
            ' the company RFC.
            FileName = String.Format("{0}_{1}_{2}", Year, Month, CompaniaInfo.Rfc)
            ds = New DataSet
            If Accion = "pagos" Then
                'OBTENER LOS PAGOS DEL MES
                Dim PagosDT As DataTable
                ' Both the payments and the invoices are queried with the same period and the
                ' configured CFDI origin, so the two tables describe the same set of documents.
                PagosDT = DIOT_BAL.GetPagos(Year, Month, configInfo.configGeneral.OriginCFDI)
                dtFacturasDiot = DIOT_BAL.GetFacturas(Year, Month, configInfo.configGeneral.OriginCFDI)
                ' The invoice table is handed to DIOT_BAL.ValidadorFacturas before it joins the
                ' DataSet, so the grid and the later "DIOT" pass see it in the state that call
                ' leaves it.
                DIOT_BAL.ValidadorFacturas(dtFacturasDiot)
                ' Invoices are added first, which is why the UPDATE step below can send
                ' ds.Tables(0) as the invoice table.
                ds.Tables.Add(dtFacturasDiot)
                ds.Tables.Add(PagosDT)

                'relacion de facturas con pagos
                rel = New DataRelation("Pagos", dtFacturasDiot.Columns("UUID"), PagosDT.Columns("UUIDDOCTOREL"), False)
                ' The relation is built with createConstraints False, so no unique or foreign-key
                ' constraint is added. Payments whose UUIDDOCTOREL matches no invoice UUID, or
                ' invoices with repeated UUIDs, are accepted without error.
                ds.Relations.Add(rel)
                ' Only the parent invoice table is sent. The payments reach the receiver only
                ' through the "Pagos" relation on that table's DataSet.
                Callback.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "UPDATE", .TableValue = ds.Tables(0)})

                Dim dtPedimentosDiot As DataTable
                Dim dtPedimentosIVA As DataTable
                ' The same report is requested twice with different selectors. "PEDIMENTOS" gives
                ' the header rows that the "DIOT" pass later filters by Aplica, and "IVA" gives
                ' their tax detail rows.
                dtPedimentosDiot = DIOT_BAL.GetReportePartidasPedimentos(Year, Month, "PEDIMENTOS")
                dtPedimentosIVA = DIOT_BAL.GetReportePartidasPedimentos(Year, Month, "IVA")

                dsComercioExterior = New DataSet
                dsComercioExterior.Tables.Add(dtPedimentosDiot)
                dsComercioExterior.Tables.Add(dtPedimentosIVA)


                ' The rel field is reused for this second relation. Tax rows are linked to their
                ' pedimento by Clave, again without constraints.
                rel = New DataRelation("IVASCE", dtPedimentosDiot.Columns("Clave"), dtPedimentosIVA.Columns("Clave"), False)
                dsComercioExterior.Relations.Add(rel)
                ' dsComercioExterior stays in a field because the "DIOT" pass reads Tables(0) from
                ' it to add the foreign supplier rows.
                Callback.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "UPDATECOMERCIO", .TableValue = dsComercioExterior.Tables(0)})

            ElseIf Accion = "DIOT" Then
                Dim FacturasDiot() As DataRow
                Dim dtLogicFacturas As DataTable
                ' LoadTable runs before any dtDiot rows are created, and the aggregation below
                ' adds rows to dtDiot with NewRow and Rows.Add.
                LoadTable()
                ' Only invoices flagged Aplica take part. This relies on dtFacturasDiot having
                ' been filled by an earlier "pagos" call.
                FacturasDiot = dtFacturasDiot.Select("Aplica = True")
                dtLogicFacturas = Nothing
                If FacturasDiot IsNot Nothing Then
                    If FacturasDiot.Length <> 0 Then
                        ' The matching rows are copied into a separate table so that the grouping
                        ' and the per-RFC filters below run on applicable invoices only.
                        dtLogicFacturas = FacturasDiot.CopyToDataTable
                        FacturasDiot = Nothing
                        ' Groups the invoices by issuing RFC. Only the keys are used, so the
                        ' result is the list of distinct RFCs.
                        Dim GroupDiot = From e In dtLogicFacturas.AsEnumerable _
                                           Group e By Key = New With {.RFC = e("RFCEMISOR")}.RFC _
                                           Into Group
                        Dim dtResume As DataTable = DIOT_BAL.ConvertToDataTable((From e In GroupDiot Select New With {.RFC = e.Key.ToString}))
                        Dim RowFact As DataRow
                        For Each MyDot As DataRow In dtResume.Rows
                            ' Each distinct RFC gets one DIOT row, with third-party type "04" and
                            ' operation type "85" fixed for every row built here.
                            RowFact = dtDiot.NewRow
                            RowFact("RFC") = MyDot("RFC")
                            RowFact("TIPOTERCERO") = "04"
                            RowFact("TIPOOPERACION") = "85"
                            ' Gathers every applicable invoice from this RFC so that their tax
                            ' columns can be summed into RowFact.
                            FacturasDiot = dtLogicFacturas.Select(String.Format("RFCEMISOR = '{0}'", MyDot("RFC")))
                            For Each dRow As DataRow In FacturasDiot
                                For Each Impss As String In ColumnsDIOTIImpuestos
                                    ' A tax column is summed only when the invoice table has it.
                                    ' The matching column in dtDiot is expected to exist already.
                                    If dtLogicFacturas.Columns.Contains(Impss.ToUpper) Then
                                        Dim ValorActual As Decimal = New Decimal
                                        Dim ValorNuevo As Decimal = New Decimal
                                        ' DBNull and empty strings count as zero, both for the
                                        ' running total held in RowFact and for the invoice value.
                                        If RowFact(Impss.ToUpper) IsNot DBNull.Value AndAlso Not String.IsNullOrEmpty(RowFact(Impss.ToUpper)) Then
                                            ValorActual = Convert.ToDecimal(RowFact(Impss.ToUpper))
                                        End If
                                        If dRow(Impss.ToUpper) IsNot DBNull.Value AndAlso Not String.IsNullOrEmpty(dRow(Impss.ToUpper)) Then
                                            ValorNuevo = Convert.ToDecimal(dRow(Impss.ToUpper))
                                        End If
                                        ' The running total is stored only while it is positive.
                                        ' With invoice values 100 then 60 the cell ends at 160.
                                        ' With 100 then -150 the sum is -50, so the cell keeps
                                        ' 100.
                                        Dim iva = ValorActual + ValorNuevo
                                        If iva > Decimal.Zero Then
                                            RowFact(Impss.ToUpper) = iva
                                        End If
                                    End If
                                Next
                            Next
                            dtDiot.Rows.Add(RowFact)
                        Next

                        ' Foreign suppliers come from the pedimento table loaded in the "pagos"
                        ' pass. These rows are added only when at least one applicable domestic
                        ' invoice was found.
                        FacturasDiot = dsComercioExterior.Tables(0).Select("Aplica = True")
                        If FacturasDiot IsNot Nothing AndAlso FacturasDiot.Length > 0 Then
                            For Each dr As DataRow In FacturasDiot
                                ' One country code, taken from the billing country, fills both the
                                ' residence and nationality columns. Each applicable pedimento row
                                ' becomes its own DIOT row, with no grouping.
                                Dim pais As String = DIOT_BAL.GetCountryCode(dr("PaisFacturacion"))
                                Dim NewRowProv As DataRow = dtDiot.NewRow()
                                NewRowProv("TIPOTERCERO") = "04"
                                NewRowProv("TIPOOPERACION") = "85"
                                NewRowProv("IDFISCAL") = dr("IndentFiscalProveedor")
                                NewRowProv("NOMBREEXTRANJERO") = dr("ProveedorMercancia")
                                NewRowProv("PAISRESIDENCIA") = pais
                                NewRowProv("NACIONALIDAD") = pais
                                ' The 16% base is worked back from the import VAT, so an
                                ' IvaImportacion of 1600 gives 1600 / 0.16 = 10000.
                                NewRowProv("VALORACTOSBYS16%") = Convert.ToDecimal(dr("IvaImportacion")) / 0.16
                                dtDiot.Rows.Add(NewRowProv)
                            Next
                        End If
                    Else
                        ' With no applicable invoices a FINISHED message is sent here, yet
                        ' execution continues to UPDATEDIOT and a second FINISHED below.
                        Callback.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "FINISHED", _
                                                                                .MssgGral = "No se encontrarón Facturas validas para generar el reporte"})
                    End If
                Else
                    Callback.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "FINISHED", _
                                                                            .MssgGral = "No se encontrarón Facturas validas para generar el reporte"})
                End If

                ' dtDiot is sent whether or not rows were added in this call.
                Callback.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "UPDATEDIOT", .TableValue = dtDiot})

            End If
            Callback.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "FINISHED"})
        Catch ex As Exception
            Callback.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "ERROR", _
                                                                    .MssgError = String.Format("LoadData: {0}", ex.Message)})
        End Try
    End Sub

    ''' <summary>
    ''' Makes DiotTable follow the order of ColumnsDIOT. Each name is upper-cased, added as a new
    ''' column if missing, then moved to its index, so the first entry ends at ordinal 0.
    ''' </summary>
    Private Function FixTable(ByVal DiotTable As DataTable) As DataTable
        Try
            For i As Integer = 0 To ColumnsDIOT.Length - 1 Step 1
                If Not DiotTable.Columns.Contains(ColumnsDIOT(i).ToUpper()) Then
                    DiotTable.Columns.Add(ColumnsDIOT(i).ToUpper())
                End If

                ' The ordinal is set even for columns that already exist, so columns found in a
                ' different order are rearranged.
                DiotTable.Columns(ColumnsDIOT(i).ToUpper()).SetOrdinal(i)
            Next

            ' Tax columns show whole-currency values ("C0") in cells and a summed total with
            ' "{0:C}" in the footer. This needs a grid column named after each upper-cased entry.
            For Each colName As String In ColumnsDIOTIImpuestos
                DIOTGridView.Columns(colName.ToUpper).DisplayFormat.FormatString = "C0"
                DIOTGridView.Columns(colName.ToUpper).DisplayFormat.FormatType = DevExpress.Utils.FormatType.Custom
                DIOTGridView.Columns(colName.ToUpper).SummaryItem.SummaryType = DevExpress.Data.SummaryItemType.Sum
                DIOTGridView.Columns(colName.ToUpper).SummaryItem.DisplayFormat = "{0:C}"
            Next

            Return DiotTable
        Catch ex As Exception
            ' Any failure is rethrown as a new exception whose message starts with "FixTable:",
            ' and the original exception is not attached.
            Throw New Exception(String.Format("FixTable: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Starts a bulk change of a check value on the selected invoice rows. It does nothing but show
    ''' a message when no invoices are loaded.
    ''' </summary>
    Private Sub IsValid(ByVal value As Boolean)
        Try
            If dtFacturasDiot IsNot Nothing AndAlso dtFacturasDiot.Rows.Count > 0 Then
                Dim selected() As Integer
                ' The selection is read here, before the worker thread exists, so ApplyChange gets
                ' a fixed array of row handles.
                selected = FacturasGridView.GetSelectedRows
                Callback.RunMethod(New Thread(Sub() ApplyChange(selected, value)))
            Else
                MessageBox.Show("No se encontrarón registros", "Information", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format("IsValid: {0}", ex.Message), "Information", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

    ''' <summary>
    ''' Sends one UNCHECK step per selected row handle, carrying the handle and the value, and
    ''' leaves the change itself to the receiver of those steps.
    ''' </summary>
    Private Sub ApplyChange(ByVal selected() As Integer, ByVal value As Boolean)
        Try
            ' A one-based counter for the progress text, so three handles show "1 de 3", "2 de 3",
            ' then "3 de 3".
            Dim cont As Integer = 1
            If selected IsNot Nothing AndAlso selected.Length > 0 Then
                Callback.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "LOAD"})
                For Each sel As Integer In selected
                    Try
                        Callback.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "SHOWSPLASH", _
                                                                                .MssgGral = "Por favor, espere un momento...", _
                                                                                .MssgDet = String.Format("Aplicando cambios: {0} de {1}", cont, selected.Length)})
                        Callback.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "UNCHECK", .IntValue = sel, .BoolValue = value})
                    Catch ex As Exception
                        ' A failure on one row is only written to the console, and the loop goes
                        ' on with the next handle.
                        Console.WriteLine(ex.Message)
                    End Try
                    cont += 1
                Next
                Callback.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "FINISHED", .MssgGral = "Proceso Finalizado"})
            Else
                Callback.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "FINISHED", .MssgGral = "Debe seleccionar por lo menos un registro"})
            End If
        Catch ex As Exception
            Callback.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "ERROR", _
                                                                    .MssgError = String.Format("ApplyChange: {0}", ex.Message)})
        End Try
    End Sub

    ''' <summary>
    ''' Saves the stored CFDI XML of each selected invoice as DirectoryXML\UUID.xml, getting the XML
    ''' from one of two sources picked by the configured origin.
    ''' </summary>
    Private Sub DownloadXML(ByVal selected() As Integer, ByVal DirectoryXML As String)
        Try
            Dim UUID As String
            Callback.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "LOAD"})

            ' The counter also advances for group rows, so the progress total is the number of
            ' handles passed in, including any group rows.
            Dim indexExport As Integer = 1
            For Each sel As Integer In selected
                ' Group rows carry no invoice, so they are skipped.
                If Not FacturasGridView.IsGroupRow(sel) Then
                    UUID = FacturasGridView.GetRowCellValue(sel, "UUID").ToString.Trim()

                    Callback.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "SHOWSPLASH", _
                                                                            .MssgGral = String.Format("Descargando XML: {0} de {1}", indexExport, selected.Length), _
                                                                            .MssgDet = UUID})

                    If Not String.IsNullOrWhiteSpace(UUID) Then
                        Dim gMaestraInfo As New CLS_gMaestraInfo()
                        Dim gMaestraBAL As New CLS_gMaestraBAL

                        ' With the default origin the XML is read through CLS_gMaestraBAL.GetXML,
                        ' and otherwise through DIOT_BAL.getXMLAuditaNet.
                        If configInfo.configGeneral.OriginCFDI = defaultOrigin Then
                            gMaestraInfo.XML = gMaestraBAL.GetXML(UUID)
                        Else
                            gMaestraInfo.XML = DIOT_BAL.getXMLAuditaNet(UUID)
                        End If


                        If String.IsNullOrEmpty(gMaestraInfo.XML) OrElse String.Compare(gMaestraInfo.XML.Trim, String.Empty, True) = 0 Then
                            ' A missing XML raises an exception, so the outer handler sends ERROR
                            ' and the remaining selected rows are not exported. Files saved
                            ' earlier in the loop stay on disk.
                            Throw New Exception(String.Format("El registro seleccionado no contiene el XML. Algunas ocaciones el SAT no regresa el XML verifique el UUID seleccionado en el portal de contribuyente del SAT: {0}", UUID))
                        End If

                        Dim xmlFile As New System.Xml.XmlDocument()
                        ' LoadXml parses the text first, so malformed XML also ends the loop
                        ' through the ERROR path.
                        xmlFile.LoadXml(gMaestraInfo.XML)
                        ' XmlDocument.Save overwrites a file already present with the same UUID
                        ' name.
                        xmlFile.Save(System.IO.Path.Combine(DirectoryXML, String.Format("{0}.xml", UUID)))
                    End If
                End If
                indexExport += 1
            Next
            Callback.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "FINISHED", .MssgGral = "Proceso Finalizado"})
        Catch ex As Exception
            Callback.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "ERROR", _
                                                                    .MssgError = String.Format("DownloadXML: {0}", ex.Message)})
        End Try
    End Sub

    ''' <summary>
    ''' Exports the selected invoices as PDFs in one of two ways chosen by the configured origin.
    ''' The default origin renders Crystal Reports here, while any other origin hands a UUID list to
    ''' the "EXPORTARPDF" menu option.
    ''' </summary>
    Private Sub DownloadPDF(ByVal selected() As Integer)
        Try
            Dim indexExport As Integer
            Dim UUID As String
            Dim reportBAL As CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL
            Dim reportInfo As CoreFoundation.eBook.EntityObjects.CLS_ReportInfo
            Dim gMaestraBAL As CLS_gMaestraBAL
            Callback.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "LOAD"})

            indexExport = 1
            'LOGICA PARA DIFERIR REPORTES/////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////////
            If configInfo.configGeneral.OriginCFDI = defaultOrigin Then

                reportBAL = New CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL
                gMaestraBAL = New CLS_gMaestraBAL()

                If selected IsNot Nothing AndAlso selected.Length > 0 Then
                    ' The output folder is chosen once, before the loop, and every PDF is written
                    ' there.
                    Dim OutPut As String = WinForms.Common.Classes.CLS_Directory.SelectPath()
                    For Each sel As Integer In selected
                        If Not FacturasGridView.IsGroupRow(sel) Then
                            UUID = FacturasGridView.GetRowCellValue(sel, "UUID").ToString.Trim()
                            Callback.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "SHOWSPLASH", _
                                                                                    .MssgGral = String.Format("Descargando PDF: {0} de {1}", indexExport, selected.Length), _
                                                                                    .MssgDet = UUID})
                            If Not String.IsNullOrWhiteSpace(UUID) Then

                                Dim gMaestraInfo As CLS_gMaestraInfo
                                ' The full record is loaded so that its Origen picks the report
                                ' layout and its ID feeds the report formula.
                                gMaestraInfo = gMaestraBAL.GetEntityObjectsByUUID(UUID)

                                ' Payroll receipts use the "GetRecibos" report, and every other
                                ' origin uses "GetComprobantes".
                                If String.Compare(gMaestraInfo.Origen, "Recibos de Nómina") = 0 Then
                                    reportInfo = reportBAL.GetReport("GetRecibos")
                                Else
                                    reportInfo = reportBAL.GetReport("GetComprobantes")
                                End If

                                Dim ReportPath As String = IO.Path.Combine(OutPut, String.Format("{0}.pdf", gMaestraInfo.uuid))
                                ' A row whose report lookup returns Nothing or an Id of 0 or less
                                ' is skipped with no message, and the loop goes on.
                                If reportInfo IsNot Nothing AndAlso reportInfo.Id > 0 Then
                                    Dim RPTFilePath As String = reportBAL.GetRPTFilePath(IO.Path.Combine(Application.StartupPath, "RPT"), reportInfo.Id)
                                    Dim FormulasCollection As New System.Collections.Hashtable
                                    ' The record ID is passed as the @gMaestraIds formula, which
                                    ' selects the document the report renders.
                                    FormulasCollection.Add("@gMaestraIds", gMaestraInfo.ID.ToString())
                                    ' The report is loaded with the global system connection
                                    ' string, not a connection specific to this form.
                                    Dim CrystalReportDoc As CrystalDecisions.CrystalReports.Engine.ReportDocument = WinForms.eBook.CLS_Report.LoadRPT(RPTFilePath, FormulasCollection, LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString)

                                    Try
                                        With CrystalReportDoc
                                            .ExportToDisk(CrystalDecisions.Shared.ExportFormatType.PortableDocFormat, ReportPath)
                                        End With
                                    Finally
                                        ' The Finally block closes and disposes the report
                                        ' document even when the export fails. The exception then
                                        ' still reaches the outer handler and ends the loop.
                                        If CrystalReportDoc IsNot Nothing Then
                                            CrystalReportDoc.Close()
                                            CrystalReportDoc.Dispose()
                                        End If
                                    End Try

                                End If
                            End If
                        End If
                        ' The counter advances for every handle, including group rows and skipped
                        ' rows, to match selected.Length in the progress text.
                        indexExport += 1
                    Next
                    Callback.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "FINISHED", .MssgGral = "Proceso Finalizado"})
                Else
                    Callback.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "FINISHED", .MssgGral = "Debe seleccionar por lo menos un registro"})
                End If

            Else
                ''Llamando a la ventana de progreso.
                Callback.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "SHOWSPLASH", _
                                                                        .MssgGral = "Por favor, espere un momento...", _
                                                                        .MssgDet = "Obteniendo Documentos a Exportar"})

                ' Collects the UUIDs of non-group rows into one comma-separated string.
                Dim uuidsSelectString As String = String.Empty

                'Obteniendo Lista de Uuids Seleccionados
                For Each index As Integer In selected
                    If Not FacturasGridView.IsGroupRow(index) Then
                        uuidsSelectString &= String.Format("{0},", FacturasGridView.GetRowCellValue(index, "UUID").ToString.Trim())
                    End If
                Next
                If uuidsSelectString.Length > 0 Then
                    ' The trailing comma is removed, so "A,B," becomes "A,B". An empty selection
                    ' leaves the string empty, and no export is attempted.
                    uuidsSelectString = uuidsSelectString.Remove(uuidsSelectString.Length - 1, 1)
                End If

                ''Obteniendo documentos a exportar
                If Not String.IsNullOrEmpty(uuidsSelectString) Then
                    Dim lstOption As New List(Of String)

                    'Agregando Uuid de la lista
                    lstOption.Add(uuidsSelectString)

                    ' The second parameter is "1" when OriginCFDI is 0, and "0" for any other
                    ' origin.
                    If configInfo.configGeneral.OriginCFDI = 0 Then
                        lstOption.Add(CStr(1))
                    Else
                        lstOption.Add(CStr(0))
                    End If

                    ' The parameter order is the UUID list first, then the origin flag.
                    Dim options As New Guardata.Classes.CLS_MenuOption("EXPORTARPDF")
                    options.ParameterList = lstOption

                    ''Llamando a la ventana de Progreso
                    Callback.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "SHOWSPLASH", _
                                                                            .MssgGral = "Por favor, espere un momento...", _
                                                                            .MssgDet = "Descargando PDF"})
                    options.PerformOption()
                End If

                ' FINISHED is sent here whether or not any UUID was collected.
                Callback.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "FINISHED"})

            End If
        Catch ex As Exception
            Callback.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "ERROR", _
                                                                    .MssgError = String.Format("DownloadPDF: {0}", ex.Message)})
        End Try
    End Sub

End Class
End Namespace
