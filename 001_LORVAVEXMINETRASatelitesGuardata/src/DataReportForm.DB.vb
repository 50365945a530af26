' Builds the data behind a DIOT report view and exports XML files and PDF reports for rows the
' user selects in the grid. LoadDiotReport runs in two modes chosen by strQuery. The first mode
' loads invoice, payment and customs tables into form fields. The second mode reads those fields
' and sums the amounts into _reportTable, so the first mode must run before it. Each long task
' reports its progress through _backgroundCallback.FireEvent: a start step, per-item steps, and
' then a closing or error step carrying a message.
Imports System.Threading
Imports System.IO
Imports System.Xml
Imports DevExpress.Data
Imports DevExpress.Utils
Imports LORVAVEX
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.DIOT
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects.DIOT
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.WinForms
Imports LORVAVEX.MINETRA.WinForms.Common.Classes
Imports LORVAVEX.MINETRA.WinForms.eBook
Imports CrystalDecisions.Shared

Partial Public NotInheritable Class DataReportForm
    Inherits eBookGeneralRibbonForm

    ''' <summary>
    ''' Holds the invoice table loaded in the first mode of LoadDiotReport; the second mode and
    ''' ExportSelectedXml read it, so it stays Nothing until that first load.
    ''' </summary>
    Private _dataTableDetail As DataTable
    ''' <summary>
    ''' Set by LoadDiotReport from the year, month and company RFC; nothing else in this file reads
    ''' it.
    ''' </summary>
    Private _currentCompanyName As String
    ''' <summary>
    ''' Holds two tables from GetReportePartidasPedimentos linked by _dataRelationMain; the second
    ''' mode of LoadDiotReport reads its first table.
    ''' </summary>
    Private _dataSetDetail As DataSet
    Private _dataRelationMain As DataRelation

    ''' <summary>
    ''' Runs one of two loading modes depending on strQuery and publishes each resulting table
    ''' through the callback. Errors are reported through the callback and are not rethrown.
    ''' </summary>
    Private Sub LoadDiotReport(ByVal Year As Integer, ByVal Month As Integer, ByVal strQuery As String)
        Try
            _backgroundCallback.FireEvent(New PROCNASA.BackgroundTask.CLS_BackgroundResponseInfo() With {
            .StepCustom = 15})
            _backgroundCallback.FireEvent(New PROCNASA.BackgroundTask.CLS_BackgroundResponseInfo() With {
                .StepCustom = 16,
                .MssgGral = 11,
                .MssgDet = 17})
            ' The year and month come from the arguments and the RFC comes from _companyInfo, so
            ' the name changes with each period loaded.
            _currentCompanyName = String.Format(18, Year, Month, _companyInfo.Rfc)
            _dataSet = New DataSet
            ' A fresh _dataSet is created on every call, but _dataTableDetail and _dataSetDetail
            ' are replaced only in this branch, so the other branch works on whatever this branch
            ' left.
            If strQuery = 19 Then
                Dim Pagos = _diotBusiness.GetPagos(Year, Month, _diotConfig.configGeneral.OriginCFDI)
                _dataTableDetail = _diotBusiness.GetFacturas(Year, Month, _diotConfig.configGeneral.OriginCFDI)
                ''Checar comprobantes pagados en otro perido anterior.
                _diotBusiness.ValidadorFacturas(_dataTableDetail)
                ' The detail table is added first, so it becomes Tables(0), which is the table
                ' published in the step below; payments become Tables(1).
                _dataSet.Tables.Add(_dataTableDetail)
                _dataSet.Tables.Add(Pagos)
                _backgroundCallback.FireEvent(New PROCNASA.BackgroundTask.CLS_BackgroundResponseInfo() With {
                                 .StepCustom = 20,
                                 .TableValue = _dataSet.Tables(0)
                                 })
                ' The same query is called with two different arguments: the first result becomes
                ' the parent table and the second the child table of the relation.
                Dim tableReportes = _diotBusiness.GetReportePartidasPedimentos(Year, Month, birParcialCD)
                Dim tablePedimentos = _diotBusiness.GetReportePartidasPedimentos(Year, Month, birParcialCDI)
                _dataSetDetail = New DataSet
                _dataSetDetail.Tables.Add(tableReportes)
                _dataSetDetail.Tables.Add(tablePedimentos)
                ' Both ends of the relation use the column named pimmpdcs. Passing False creates
                ' no constraints, so duplicate parent keys and child rows without a parent are
                ' allowed.
                _dataRelationMain = New DataRelation(birCDP__CDI, tableReportes.Columns(pimmpdcs), tablePedimentos.Columns(pimmpdcs), False)
                _dataSetDetail.Relations.Add(_dataRelationMain)
                _backgroundCallback.FireEvent(New PROCNASA.BackgroundTask.CLS_BackgroundResponseInfo() With {
                                 .StepCustom = 21,
                                 .TableValue = _dataSetDetail.Tables(0)
                                 })

            ElseIf strQuery = 22 Then
                ' Called before any row is added to _reportTable in this branch.
                BuildReportColumns()
                Dim aRowsProveedores As DataRow()
                ' Depends on _dataTableDetail from the first mode; if that mode has not run, this
                ' throws and the Catch reports the error.
                aRowsProveedores = _dataTableDetail.Select(PedimentosSinProveedor)
                Dim DtIva16 As DataTable = Nothing
                If aRowsProveedores IsNot Nothing AndAlso aRowsProveedores.Length > 0 Then
                    DtIva16 = aRowsProveedores.CopyToDataTable()
                    aRowsProveedores = Nothing
                    ' Grouping by rfc yields one entry per distinct supplier, so each supplier
                    ' gets exactly one report row, however many invoices it has.
                    Dim agrupados = From fila In DtIva16.AsEnumerable()
                                    Group fila By rfcClave = fila(diot.rfc) Into Group
                                    Select New With {.rfc = CStr(rfcClave)}
                    Dim Preparar = _diotBusiness.ConvertToDataTable(agrupados)

                    For Each row As DataRow In Preparar.Rows
                        Dim newRow = _reportTable.NewRow()
                        newRow.Item(diot.rfc) = row.Item(diot.rfc)
                        newRow.Item(diot.Cve_TipoProveedor) = diot04adiot8
                        newRow.Item(diot.idOperacion) = diot85
                        ' Gets every invoice row for the current rfc, so the inner loops add up
                        ' all of that supplier's amounts into one newRow.
                        Dim aRows = DtIva16.Select(String.Format(diot86, row.Item(diot.rfc)))
                        For Each item In aRows
                            For Each itemCamposDiot In _amountColumns
                                ' Only amount columns that exist in the source table are summed;
                                ' names are upper-cased on both sides so they match the column
                                ' names.
                                If DtIva16.Columns.Contains(itemCamposDiot.ToUpper()) Then
                                    Dim TotalLocal As Decimal = 0
                                    Dim TotalLocal0 As Decimal = 0

                                    ' An empty or DBNull cell counts as 0, both for the running
                                    ' total and for the incoming value below.
                                    If (newRow.Item(itemCamposDiot.ToUpper()) IsNot DBNull.Value) AndAlso Not (String.IsNullOrEmpty(newRow.Item(itemCamposDiot.ToUpper()))) Then
                                        TotalLocal = Convert.ToDecimal(newRow.Item(itemCamposDiot.ToUpper()))
                                    End If
                                    If (item.Item(itemCamposDiot.ToUpper()) IsNot DBNull.Value) AndAlso Not (String.IsNullOrEmpty(item.Item(itemCamposDiot.ToUpper()))) Then
                                        TotalLocal0 = Convert.ToDecimal(item.Item(itemCamposDiot.ToUpper()))
                                    End If
                                    Dim TotalFinal = (TotalLocal + TotalLocal0)
                                    ' A sum is written only when it is positive. For example, 0 +
                                    ' 250 writes 250, but 0 + (-100) leaves the cell as it was, so
                                    ' negative amounts never reach the report.
                                    If (TotalFinal > 0) Then
                                        newRow.Item(itemCamposDiot.ToUpper()) = TotalFinal
                                    End If
                                End If
                            Next
                        Next
                        _reportTable.Rows.Add(newRow)
                    Next
                    ' Applies the same filter to the parent customs table. Each match adds its own
                    ' row with no grouping, unlike the per-rfc rows above.
                    aRowsProveedores = _dataSetDetail.Tables(0).Select(PedimentosSinProveedor)
                    If (aRowsProveedores IsNot Nothing AndAlso aRowsProveedores.Length > 0) Then
                        For Each itemPedimentos In aRowsProveedores
                            'Buscar pais.
                            Dim strPais As String = _diotBusiness.GetCountryCode(itemPedimentos(pimmprcn))
                            Dim newRow = _reportTable.NewRow()
                            newRow.Item(diot.Cve_TipoProveedor) = diot04adiot8
                            newRow.Item(diot.idOperacion) = diot85
                            newRow.Item(diot.nombreProveedor) = itemPedimentos(prcnombr)
                            newRow.Item(diot.idFiscalExtranjero) = itemPedimentos(pimmrfc1)
                            newRow.Item(diot.nombrePaisResidencia) = strPais
                            newRow.Item(diot.nombrePaisNacionalidad) = strPais

                            ' The amount is converted to Double and divided by 0.16; for example,
                            ' 160 gives 1000.
                            newRow.Item(diot.ValorActos) = Convert.ToDouble(Convert.ToDecimal(itemPedimentos(pimmvacu))) / 0.16 'No es necesario agregar un registro de pedimentos por cada pedimentos
                            _reportTable.Rows.Add(newRow)
                        Next
                    End If
                Else
                    ' With no matching invoice rows, only this message step fires; _reportTable is
                    ' still published below with whatever rows it holds.
                    _backgroundCallback.FireEvent(New PROCNASA.BackgroundTask.CLS_BackgroundResponseInfo() With {.StepCustom = 23,
                                     .MssgGral = 24})
                End If
                _backgroundCallback.FireEvent(New PROCNASA.BackgroundTask.CLS_BackgroundResponseInfo() With {
                                          .StepCustom = 25,
                                          .TableValue = _reportTable
                                 })
            End If
            ' Fires the closing step after either mode, and also when strQuery matches neither
            ' mode.
            _backgroundCallback.FireEvent(New PROCNASA.BackgroundTask.CLS_BackgroundResponseInfo() With {
                                          .StepCustom = 23})
        Catch ex As Exception
            _backgroundCallback.FireEvent(New PROCNASA.BackgroundTask.CLS_BackgroundResponseInfo() With {.StepCustom = 26,
                             .MssgError = String.Format(27, ex.Message)})
        End Try
    End Sub

#Region "Métodos para Armar DIOT"

    ''' <summary>
    ''' Ensures that every key column exists in DtConceptos and moves it to position i. Key columns
    ''' therefore end up first, in _keyColumns order: with three keys, they take ordinals 0, 1 and
    ''' 2.
    ''' </summary>
    Private Function FormatReportColumns(ByVal DtConceptos As DataTable) As DataTable
        Try
            For i As Integer = 0 To _keyColumns.Length - 1 'Agregar los Campos para las Columnas del CSV que solamente se manejaran en el Reporte de DIOT y Agregarlos a la tabla de DIOT
                If DtConceptos.Columns.Contains(_keyColumns(i).ToUpper()) = False Then
                    ' Columns added here use the default type, String, and upper-cased names, the
                    ' same form as the lookups elsewhere.
                    DtConceptos.Columns.Add(_keyColumns(i).ToUpper())
                End If
                DtConceptos.Columns(_keyColumns(i).ToUpper()).SetOrdinal(i)
            Next
            For Each itemDiot In _amountColumns 'Formtaemos las columnas con el formato apropiado para el tipo de moneda
                ' Sets the grid columns, not DtConceptos, so each amount column must already exist
                ' in dgDiot under its upper-cased name; a missing one throws and is wrapped below.
                dgDiot.Columns(itemDiot.ToUpper()).DisplayFormat.FormatString = diot87
                dgDiot.Columns(itemDiot.ToUpper()).DisplayFormat.FormatType = FormatType.Custom
                dgDiot.Columns(itemDiot.ToUpper()).SummaryItem.SummaryType = SummaryItemType.Sum
                dgDiot.Columns(itemDiot.ToUpper()).SummaryItem.DisplayFormat = 88
            Next
            Return DtConceptos

        Catch ex As Exception
            ' Only the message text is kept in the new exception; the original exception is not
            ' attached.
            Throw New Exception(String.Format(89, ex.Message))
        End Try
    End Function

#End Region

#Region "Métodos Obtención y Descarga de XML"

    Private Sub ExportSelectedXml(ByVal forzar As Boolean)
        Try
            ' Shows a message box instead of starting work when no invoice data has been loaded.
            If _dataTableDetail Is Nothing OrElse _dataTableDetail.Rows.Count <= 0 Then
                MessageBox.Show(90, 91, MessageBoxButtons.OK, MessageBoxIcon.Information)
            Else
                ' The selected row handles are read here, on the UI thread, and passed to the
                ' background thread as an array.
                Dim filasSeleccionadas = dgDiotV.GetSelectedRows()
                _backgroundCallback.RunMethod(New Thread(Sub() ProcessSelectedRows(filasSeleccionadas, forzar)))
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format(92, ex.Message), 91, MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

    ''' <summary>
    ''' Does no export itself; for each row handle it fires a step that carries the handle and the
    ''' forzar flag, and the callback handles that step.
    ''' </summary>
    Private Sub ProcessSelectedRows(ByVal filas As Integer(), ByVal forzar As Boolean)
        Try
            Dim i As Integer = 1
            If filas IsNot Nothing AndAlso filas.Length > 0 Then
                _backgroundCallback.FireEvent(New PROCNASA.BackgroundTask.CLS_BackgroundResponseInfo() With {
                            .StepCustom = 15})
                For Each fila In filas
                    Try
                        _backgroundCallback.FireEvent(New PROCNASA.BackgroundTask.CLS_BackgroundResponseInfo() With {
                            .StepCustom = 16,
                            .MssgGral = 11,
                            .MssgDet = String.Format(93, i, filas.Length)})
                        _backgroundCallback.FireEvent(New PROCNASA.BackgroundTask.CLS_BackgroundResponseInfo() With {
                            .StepCustom = 94,
                            .IntValue = fila,
                            .BoolValue = forzar})
                    Catch ex As Exception
                        ' A failure on one row is only written to the console, and the loop goes
                        ' on with the next row.
                        Console.WriteLine(ex.Message)
                    End Try
                    i += 1
                Next
                _backgroundCallback.FireEvent(New PROCNASA.BackgroundTask.CLS_BackgroundResponseInfo() With {
                    .StepCustom = 23,
                    .MssgGral = 30
                })
            Else
                ' An empty or Nothing selection goes straight to the closing step with its own
                ' message.
                _backgroundCallback.FireEvent(New PROCNASA.BackgroundTask.CLS_BackgroundResponseInfo() With {
                    .StepCustom = 23,
                    .MssgGral = 95
                })
            End If
        Catch ex As Exception
            _backgroundCallback.FireEvent(New PROCNASA.BackgroundTask.CLS_BackgroundResponseInfo() With {
             .StepCustom = 26,
             .MssgError = String.Format(96, ex.Message)
                })
        End Try
    End Sub

    ''' <summary>
    ''' Saves the XML of each selected non-group row as a file under ruta, named from its UUID.
    ''' </summary>
    Private Sub SaveXmlToFolder(ByVal filas As Integer(), ByVal ruta As String)
        Try
            _backgroundCallback.FireEvent(New PROCNASA.BackgroundTask.CLS_BackgroundResponseInfo() With {
                        .StepCustom = 15})
            ' Starts at 0 and also counts group rows, so the progress message shows how many rows
            ' came before the current one.
            Dim i = 0
            For Each rowSelected In filas
                If Not dgDiotV.IsGroupRow(rowSelected) Then
                    Dim UUID As String = dgDiotV.GetRowCellValue(rowSelected, diotuuid).ToString().Trim()
                    _backgroundCallback.FireEvent(New PROCNASA.BackgroundTask.CLS_BackgroundResponseInfo() With {
                     .StepCustom = 16,
                     .MssgGral = String.Format(97, i, filas.Length),
                     .MssgDet = UUID
                    })
                    If Not String.IsNullOrWhiteSpace(UUID) Then
                        Dim vgFactursInfoLocal = New CLS_gMaestraInfo
                        Dim GubDAL = New CLS_gMaestraBAL
                        ' The XML source depends on the configured CFDI origin: the master data
                        ' layer for the default origin, otherwise getXMLAuditaNet.
                        If _diotConfig.configGeneral.OriginCFDI = _defaultOriginCfdi Then
                            vgFactursInfoLocal.XML = GubDAL.GetXML(UUID)
                        Else 'Origen AuditaNet
                            vgFactursInfoLocal.XML = _diotBusiness.getXMLAuditaNet(UUID)
                        End If
                        If String.IsNullOrEmpty(vgFactursInfoLocal.XML) OrElse (String.Compare(vgFactursInfoLocal.XML.Trim(), String.Empty, True) = 0) Then
                            ' The Catch sits outside the loop, so one missing XML stops the whole
                            ' export and later rows are not saved.
                            Throw New Exception(String.Format(28, UUID))
                        End If
                        Dim documentoxml = New XmlDocument()
                        ' LoadXml parses the text before saving, so malformed XML also raises an
                        ' error and stops the loop.
                        documentoxml.LoadXml(vgFactursInfoLocal.XML)
                        documentoxml.Save(Path.Combine(ruta, String.Format(29, UUID)))
                    End If
                End If
                i += 1
            Next
            _backgroundCallback.FireEvent(New PROCNASA.BackgroundTask.CLS_BackgroundResponseInfo() With {
                .StepCustom = 23,
                .MssgGral = 30
            })
        Catch ex As Exception
            _backgroundCallback.FireEvent(New PROCNASA.BackgroundTask.CLS_BackgroundResponseInfo() With {
             .StepCustom = 26,
             .MssgError = String.Format(32, ex.Message)
                })
        End Try
    End Sub

    ''' <summary>
    ''' For the default origin, renders a report to disk for each selected row. For any other
    ''' origin, passes the UUID list to a menu option.
    ''' </summary>
    Private Sub ExportReportsToFolder(ByVal filas As Integer())
        Try
            _backgroundCallback.FireEvent(New PROCNASA.BackgroundTask.CLS_BackgroundResponseInfo() With {
                        .StepCustom = 15})
            Dim i As Integer = 1
            If _diotConfig.configGeneral.OriginCFDI = _defaultOriginCfdi Then
                Dim reporteBal = New CLS_ReportBAL
                Dim maestraBal = New CLS_gMaestraBAL
                If filas Is Nothing OrElse filas.Length <= 0 Then
                    ' Returns after the start step, before any folder is asked for and without
                    ' firing the closing step.
                    Return
                End If
                ' The folder is chosen once, and every file in this loop is written there.
                Dim rutaDestino As String = CLS_Directory.SelectPath()
                For Each fila In filas
                    If Not dgDiotV.IsGroupRow(fila) Then
                        Dim UUID As String = dgDiotV.GetRowCellValue(fila, diotuuid).ToString().Trim()
                        _backgroundCallback.FireEvent(New PROCNASA.BackgroundTask.CLS_BackgroundResponseInfo() With {
                         .StepCustom = 16,
                         .MssgGral = String.Format(97, i, filas.Length),
                         .MssgDet = UUID
                        })
                        If Not String.IsNullOrWhiteSpace(UUID) Then
                            Dim infoMaestra As CLS_gMaestraInfo = maestraBal.GetEntityObjectsByUUID(UUID)
                            Dim reporte As CLS_ReportInfo
                            ' The report template is chosen by the record's Origen value, and each
                            ' branch loads a different report from reporteBal.
                            If String.Compare(infoMaestra.Origen, 98) = 0 Then
                                reporte = reporteBal.GetReport(99)
                            Else
                                reporte = reporteBal.GetReport(100)
                            End If
                            Dim archivoDestino As String = Path.Combine(rutaDestino, String.Format(101, infoMaestra.uuid))
                            ' Rows whose report is missing or has an Id of 0 or less are skipped
                            ' without a message.
                            If reporte IsNot Nothing AndAlso reporte.Id > 0 Then
                                Dim rutaRpt As String = reporteBal.GetRPTFilePath(Path.Combine(Application.StartupPath, 102), reporte.Id)
                                ' The report receives the record's ID as text under a single key.
                                Dim parametros = New Hashtable()
                                parametros.Add(103, infoMaestra.ID.ToString())
                                Dim documento = CLS_Report.LoadRPT(rutaRpt, parametros, PROCNASA.[GLOBAL].CONFIG.SystemConnectionString)
                                Try
                                    documento.ExportToDisk(ExportFormatType.PortableDocFormat, archivoDestino)
                                Finally
                                    documento.Close()
                                    documento.Dispose()
                                End Try
                            End If
                        End If
                    End If
                    i += 1
                Next
                _backgroundCallback.FireEvent(New PROCNASA.BackgroundTask.CLS_BackgroundResponseInfo() With {
                    .StepCustom = 23,
                    .MssgGral = 30
                })
            Else
                _backgroundCallback.FireEvent(New PROCNASA.BackgroundTask.CLS_BackgroundResponseInfo() With {
                    .StepCustom = 16,
                    .MssgGral = 11,
                    .MssgDet = 104})
                ' Builds one text value by formatting each UUID and appending it, for non-group
                ' rows only.
                Dim listaUUID As String = String.Empty
                For Each fila In filas
                    If Not dgDiotV.IsGroupRow(fila) Then
                        Dim UUID As String = dgDiotV.GetRowCellValue(fila, diotuuid).ToString().Trim()
                        listaUUID += String.Format(105, UUID)
                    End If
                Next
                If listaUUID.Length > 0 Then
                    ' Drops the last character of the joined text, for example the trailing
                    ' separator after the final UUID.
                    listaUUID = listaUUID.Remove(listaUUID.Length - 1, 1)
                End If
                If Not String.IsNullOrEmpty(listaUUID) Then
                    Dim listaParametros = New List(Of String)
                    listaParametros.Add(listaUUID)
                    If _diotConfig.configGeneral.OriginCFDI = _defaultOriginCfdi Then
                        listaParametros.Add(CStr(1))
                    Else
                        listaParametros.Add(CStr(0))
                    End If
                    ' The selection is handed to this menu option as a parameter list: the UUID
                    ' text first, then an origin flag.
                    Dim opcion = New PrincipalMenuOptions(106)
                    opcion.ParameterList = listaParametros
                    _backgroundCallback.FireEvent(New PROCNASA.BackgroundTask.CLS_BackgroundResponseInfo() With {
                        .StepCustom = 16,
                        .MssgGral = 11,
                        .MssgDet = 107})
                    ' Runs the option after the progress message, and the closing step follows
                    ' below.
                    opcion.PerformOption()
                End If
                _backgroundCallback.FireEvent(New PROCNASA.BackgroundTask.CLS_BackgroundResponseInfo() With {
                    .StepCustom = 23})
            End If
        Catch ex As Exception
            _backgroundCallback.FireEvent(New PROCNASA.BackgroundTask.CLS_BackgroundResponseInfo() With {
             .StepCustom = 26,
             .MssgError = String.Format(108, ex.Message)
                })
        End Try
    End Sub
#End Region

End Class
