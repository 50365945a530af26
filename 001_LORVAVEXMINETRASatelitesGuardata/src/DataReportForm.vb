' A DevExpress ribbon form that lets the user pick a year and month, shows report rows in a grid
' bound to a DataTable, and exports or drills into the selected rows. Loading builds the period
' lists, creates the background runner, loading splash and business objects, reads the company
' header, builds the table columns, sets up grid summaries and then locks the result controls.
' Loading and exporting are handed to _backgroundCallback.RunMethod on new threads, so the UI
' thread returns at once. The worker methods report progress and failures by firing
' CLS_BackgroundResponseInfo events instead of throwing.
Imports System.IO
Imports DevExpress.XtraBars
Imports DevExpress.Data
Imports LORVAVEX.EVRERA.BackgroundTask
Imports LORVAVEX.EVRERA.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.DIOT
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects.DIOT

Partial Public NotInheritable Class DataReportForm
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

#Region "Atributos de Formularios (Señales)"

    ''' <summary>
    ''' Shared by every button handler and worker method here. Its GralCallBack event is wired to
    ''' HandleBackgroundResponse in InitializeForm, and workers report steps through FireEvent on
    ''' it.
    ''' </summary>
    Private _backgroundCallback As LORVAVEX.EVRERA.BackgroundTask.CLS_BackgroundCallBack
    Private _loadingSplash As LORVAVEX.EVRERA.Controls.CTRL_LoadingSplash

#End Region

#Region "Métodos de Usuario"
    Private _diotBusiness As CLS_DIOT_BAL
    ''' <summary>
    ''' Grid data source created by BuildReportColumns. Key columns are String and amount columns
    ''' are Decimal, with every column name upper-cased.
    ''' </summary>
    Private _reportTable As DataTable
    Private _companyTitle As String
    Private _companyInfo As LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_CompaniaInfo
    Private _companyBal As LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL

    ''' <summary>
    ''' Upper-cased copies of these names become the first table columns, so column 0, which gets
    ''' the Count summary, is the first key column.
    ''' </summary>
    Private _keyColumns As String()
    ''' <summary>
    ''' Each name becomes a Decimal column that ConfigureSummaryColumns formats as currency with a
    ''' Sum footer; it is looked up again by its upper-cased name.
    ''' </summary>
    Private _amountColumns As String()
    ''' <summary>
    ''' Filled by LoadDiotConfig; ProcessSelectedRecord reads configGeneral.OriginCFDI from it, so
    ''' it must be loaded before a drill-down.
    ''' </summary>
    Private _diotConfig As CLS_ConfigDIOT_Info
    ''' <summary>
    ''' Serves as the origin for a new config when no config file exists, and as the value compared
    ''' against the configured origin to choose the drill-down flag.
    ''' </summary>
    Private _defaultOriginCfdi As String

    ''' <summary>
    ''' Requires exactly one selected row. More than one shows a warning and stops, and none shows
    ''' the select prompt. A blank "Id Proveedor" cell does nothing at all.
    ''' </summary>
    Private Sub ProcessSelectedRecord(sender As Object, e As ItemClickEventArgs)
        Try
            Dim rowsSelection As Integer()
            Dim itemCadena As String
            rowsSelection = ViewGeneral.GetSelectedRows
            If rowsSelection IsNot Nothing Then
                If rowsSelection.Length > 1 Then
                    MessageBox.Show("Por favor, selecione sólo un nivel para ejecutar esta operación", "Aviso de validación", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If
            End If
            If rowsSelection IsNot Nothing Then
                If rowsSelection.Length = 1 Then
                    itemCadena = ViewGeneral.GetRowCellValue(rowsSelection(0), "Id Proveedor").ToString
                    If Not String.IsNullOrEmpty(itemCadena.Trim) Then
                        Dim parameters As New List(Of String)
                        parameters.Add(itemCadena.Trim)
                        'Cambio de proveedor en la DIOT (Detalle Auxiliares)
                        If Me._diotConfig.configGeneral.OriginCFDI = Me._defaultOriginCfdi Then
                            ' The list holds strings, so the flag travels as "1" when the
                            ' configured CFDI origin equals the default and as "0" otherwise,
                            ' after the trimmed supplier id.
                            parameters.Add(1)
                        Else
                            parameters.Add(0)
                        End If

                        Dim detailOptions As New PrincipalMenuOptions("Detallado Complementos")
                        detailOptions.ParameterList = parameters
                        detailOptions.PerformOption()
                    End If
                Else
                    MessageBox.Show("Por favor, seleccione un elemento para ejecutar la operación", "Aviso de validación", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            Else
                MessageBox.Show("Por favor, seleccione un elemento para ejecutar la operación", "Aviso de validación", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format("Ocurrió un error al Generar reporte. Descripción: {0}", ex.Message), "Aviso de validación", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

    ''' <summary>
    ''' Prompts for a folder only when at least one row is selected; an empty selection silently
    ''' does nothing. The row indices and path are captured by the lambda before the thread starts.
    ''' </summary>
    Private Sub ExportWithFolderPicker(sender As Object, e As ItemClickEventArgs)
        Try
            Dim rowsSelection As Integer() = Me.ViewGeneral.GetSelectedRows
            If rowsSelection IsNot Nothing AndAlso rowsSelection.Length > 0 Then
                'Obtener directorio
                Dim filePath As String = LORVAVEX.MINETRA.WinForms.Common.Classes.CLS_Directory.SelectPath()
                If Not String.IsNullOrEmpty(filePath) Then
                    _backgroundCallback.RunMethod(New Threading.Thread(Sub() Me.SaveXmlToFolder(rowsSelection, filePath)))
                Else
                    MessageBox.Show("Por favor, seleccione un elemento para ejecutar la operación", "Aviso de validación", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format("Ocurrió un error al Generar los reportes. Descripción: {0}", ex.Message), "Aviso de validación", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

    ''' <summary>
    ''' Same background pattern as ExportWithFolderPicker, but no folder is asked for and an empty
    ''' selection shows the prompt.
    ''' </summary>
    Private Sub ExportSelectedRowsInBackground(sender As Object, e As ItemClickEventArgs)
        Try
            Dim rowsSelection As Integer() = Me.ViewGeneral.GetSelectedRows
            If rowsSelection.Length > 0 Then
                _backgroundCallback.RunMethod(New Threading.Thread(Sub() Me.ExportReportsToFolder(rowsSelection)))
            Else
                MessageBox.Show("Por favor, seleccione un elemento para ejecutar la operación", "Aviso de validación", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format("Ocurrió un error al Generar el archivo TXT. Descripción: {0}", ex.Message), "Aviso de validación", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

    ''' <summary>
    ''' The config is reloaded after the modal dialog closes, whatever its result, so later
    ''' drill-downs use any changed origin.
    ''' </summary>
    Private Sub ShowConfigAndReload(sender As Object, e As ItemClickEventArgs)
        Try
            Using configForm As New NForm
                configForm.ShowDialog()
            End Using
            Me.LoadDiotConfig()
        Catch ex As Exception
            MessageBox.Show(String.Format("", ex.Message), "", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' The four step handlers differ only in the index given to LoadDataInBackground, 0 to 3 in
    ''' order. Each starts its own thread and returns immediately.
    ''' </summary>
    Private Sub StartBackgroundStepOne(sender As Object, e As ItemClickEventArgs)
        Try
            _backgroundCallback.RunMethod(New Threading.Thread(Sub() Me.LoadDataInBackground(0)))
        Catch ex As Exception
            Throw New Exception(String.Format("", ex.Message))
        End Try
    End Sub

    Private Sub StartBackgroundStepTwo(sender As Object, e As ItemClickEventArgs)
        Try
            _backgroundCallback.RunMethod(New Threading.Thread(Sub() Me.LoadDataInBackground(1)))
        Catch ex As Exception
            Throw New Exception(String.Format("", ex.Message))
        End Try
    End Sub

    Private Sub StartBackgroundStepThree(sender As Object, e As ItemClickEventArgs)
        Try
            _backgroundCallback.RunMethod(New Threading.Thread(Sub() Me.LoadDataInBackground(2)))
        Catch ex As Exception
            Throw New Exception(String.Format("", ex.Message))
        End Try
    End Sub

    Private Sub StartBackgroundStepFour(sender As Object, e As ItemClickEventArgs)
        Try
            _backgroundCallback.RunMethod(New Threading.Thread(Sub() Me.LoadDataInBackground(3)))
        Catch ex As Exception
            Throw New Exception(String.Format("", ex.Message))
        End Try
    End Sub

    Private Sub OnNoOpEvent(sender As Object, e As EventArgs)
    End Sub

    Private Sub ShowValueMessage(sender As Object, e As EventArgs)
        MessageBox.Show(sender.ToString())
    End Sub
#End Region


#Region "Métodos Generador"

    ''' <summary>
    ''' Exceptions from InitializeForm leave the Load handler wrapped with a Spanish message.
    ''' </summary>
    Private Sub frm_Ejercicio_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        InitializeForm()
    End Sub

    Private Sub InitializeForm()
        Try
            FormNameBarStaticItem.Caption = Me.Name
            ProgramMessageBarStaticItem.Caption = Global.LORVAVEX.EVRERA.[GLOBAL].CONFIG.ProjectName

            'Años
            Dim currentDate As Date = Date.Now()
            Dim lastYear As Integer = currentDate.Year
            ' The year list runs from 2014 through the current year inclusive, e.g. 12 entries in
            ' 2025.
            Dim firstYear As Integer = 2014

            While firstYear <= lastYear
                cb_Ejercicio.Properties.Items.Add(firstYear)
                firstYear += 1
            End While

            'Meses
            cb_Mes.Properties.Items.AddRange(New Object() {"Enero", "Febrero", "Marzo", "Abril", "Mayo", "Junio", "Julio", "Agosto", "Septiembre", "Octubre", "Noviembre", "Diciembre"})
            ' The default period is the previous month. AddMonths(-1) rolls January back to
            ' December of the prior year, e.g. January 2025 gives year 2024 and month index 11.
            cb_Ejercicio.EditValue = Date.Now().AddMonths(-1).Year
            cb_Mes.SelectedIndex = Date.Now().AddMonths(-1).Month - 1

            'Inicializar clase asíncrona
            _backgroundCallback = New LORVAVEX.EVRERA.BackgroundTask.CLS_BackgroundCallBack
            ' Must be attached before any RunMethod call, or the progress events fired by the
            ' workers would have no listener here.
            AddHandler _backgroundCallback.GralCallBack, AddressOf HandleBackgroundResponse
            _loadingSplash = New LORVAVEX.EVRERA.Controls.CTRL_LoadingSplash(Me, LORVAVEX.EVRERA.Controls.CTRL_LoadingSplash.eLoadingType.GetView, DevExpress.Utils.HorzAlignment.Default)
            _diotBusiness = New CLS_DIOT_BAL

            _companyBal = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL
            _companyInfo = _companyBal.GetCompaniaInfo()
            ' Company info is read once at startup; its RFC and business name label the grid
            ' group.
            gc_Encubierto.Text = String.Format("Razón social del Contribuyente ({0}) ->  {1}", _companyInfo.Rfc, _companyInfo.RazonSocial)
            ' Order matters: the table must exist before ConfigureSummaryColumns binds it and
            ' looks up its columns, and the controls are disabled last until data arrives.
            BuildReportColumns()
            ConfigureSummaryColumns()
            DisableActionButtons()
        Catch ex As Exception
            Throw New Exception(String.Format("Contacte a su administrador. (frm_Ejercicio.CargarDetalle). Descripción: {0}", ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' When the file exists the config is deserialized from it. Otherwise a new config gets the
    ''' default CFDI origin and useContaNET turned off. Any error is rethrown with a Spanish
    ''' message.
    ''' </summary>
    Private Sub LoadDiotConfig()
        Try
            Dim configName As String = "".Replace("", String.Empty)
            If File.Exists(configName) Then
                Dim objCFGDIOT As CLS_ConfigDIOT_Info = CLS_ConfigDIOT_Info.Deserialize(configName)
                _diotConfig = objCFGDIOT
            Else
                _diotConfig = New CLS_ConfigDIOT_Info

                Me._diotConfig.configGeneral.OriginCFDI = Me._defaultOriginCfdi
                Me._diotConfig.configGeneral.useContaNET = False
            End If
        Catch ex As Exception
            Throw New Exception(String.Format("Error al obtener configuración de DIOT. Descripción: {0}", ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' Locks the pivot page and the period editors until EnableResultPages finds rows.
    ''' </summary>
    Private Sub DisableActionButtons()
        bbi_OtrosPagosSinRetencion.Enabled = False
        PivotGrid.Enabled = False
        bei_Ejercicio.Enabled = False
        bei_Mes.Enabled = False
    End Sub


    ''' <summary>
    ''' Acts only when the table has at least one row. A Nothing or empty table leaves everything
    ''' disabled; otherwise it also switches to the pivot page.
    ''' </summary>
    Private Sub EnableResultPages()
        If _reportTable IsNot Nothing AndAlso _reportTable.Rows.Count > 0 Then
            PivotGrid.Enabled = True
            tc_EjercicioGeneral.SelectedPage = PivotGrid
            bei_Ejercicio.Enabled = True
            bei_Mes.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Replaces _reportTable with a new empty table on each call. Two names that match after
    ''' upper-casing make Columns.Add throw, which is rewrapped.
    ''' </summary>
    Private Sub BuildReportColumns()
        Try
            'Crear las tablas
            _reportTable = New DataTable
            For Each item In _keyColumns
                _reportTable.Columns.Add(item.ToUpper, GetType(String))
            Next
            For Each item In _amountColumns
                _reportTable.Columns.Add(item.ToUpper, GetType(Decimal))

            Next
        Catch ex As Exception
            Throw New Exception(String.Format("No fue posible crear las columnas de los objetos pivote. Descripción: {0}", ex.Message))
        End Try
    End Sub

    Private Sub ConfigureSummaryColumns()
        Try
            'Objetos madre
            Me.GridControlGeneral.DataSource = _reportTable
            ' Column 0 gets a row Count footer, while amount columns get Sums below.
            Me.ViewGeneral.Columns(0).SummaryItem.SummaryType = SummaryItemType.Count

            For Each field In _amountColumns
                ' "$#,0.00#" shows two fixed decimals and one optional decimal, e.g. 1234.5 as
                ' $1,234.50 and 1234.5678 as $1,234.568.
                ViewGeneral.Columns(field.ToUpper).DisplayFormat.FormatString = "{0:$#,0.00#}"
                ViewGeneral.Columns(field.ToUpper).DisplayFormat.FormatType = DevExpress.Utils.FormatType.Custom
                ViewGeneral.Columns(field.ToUpper).SummaryItem.SummaryType = SummaryItemType.Sum
                ViewGeneral.Columns(field.ToUpper).SummaryItem.DisplayFormat = "{0:$#,0.00#}"
            Next
        Catch ex As Exception
            Throw New Exception(String.Format("No fue posible crear el formato de las columnas de los objetos pivote. Descripción: {0}", ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' Writes one tab-separated line per row that passes HasNonZeroAmount and skips the other rows.
    ''' Errors become an "Interrupción de Tarea" event with MssgError instead of reaching the
    ''' caller.
    ''' </summary>
    Private Sub WriteRowsToFile(path As String)
        Try
            _backgroundCallback.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "Generando archivo TXT"})
            _backgroundCallback.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "Iniciando escritura de archivo TXT", .MssgGral = "Se estan escribiendo los registros en el archivo TXT.", .MssgDet = "Escribiendo datos en archivo TXT..."})
            ' The Finally that follows disposes the writer even if a row fails mid-loop, so the
            ' file handle is released before the error event fires.
            Dim writer As New StreamWriter(path)
            Try
                'Escribir líneas
                For Each row As DataRow In _reportTable.Rows
                    If HasNonZeroAmount(row) Then
                        ' Values join in column order. DBNull becomes an empty field, and Decimals
                        ' use the current culture's format.
                        Dim linea As String = String.Join(vbTab, row.ItemArray)
                        linea = String.Format("{0}", linea)
                        writer.WriteLine(linea)
                    End If
                Next
            Finally
                writer.Dispose()
            End Try
            _backgroundCallback.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "Terminado", .MssgGral = "El archivo TXT se creó correctamente."})
        Catch ex As Exception
            _backgroundCallback.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "Interrupción de Tarea", .MssgError = String.Format("No fue posible generar el archivo TXT. Descripción: {0}", ex.Message)})
        End Try
    End Sub

    ''' <summary>
    ''' Returns True at the first listed column whose value is not DBNull and converts to a Double
    ''' above zero. A row holding only zero, negative or null amounts gives False. An unknown column
    ''' name throws and is rewrapped.
    ''' </summary>
    Private Function HasNonZeroAmount(rw As DataRow) As Boolean
        Try
            Dim rowNames As String() = {"", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", ""}
            For Each n In rowNames
                If Not IsDBNull(rw.Item(n)) Then
                    If Convert.ToDouble(rw.Item(n)) > 0 Then
                        Return True
                    End If
                End If
            Next
            Return False
        Catch ex As Exception
            Throw New Exception(String.Format("Contacte a su administrador. (frm_Ejercicio.ValidarLinea). Descripción: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Fills a template workbook with the company title and the table values, saves it to path in
    ''' Excel 97-2003 format, and opens it when Tipo is True. Progress and failures go out as
    ''' background events.
    ''' </summary>
    Private Sub SaveReportToExcel(path As String, ByVal Tipo As Boolean)
        Try
            Dim GenerarArchivo As String = New FileInfo("Resources\TXT\Plantilla.TXT").FullName
            Dim RutaSalida As String = New FileInfo("Salidas\").FullName

            _backgroundCallback.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "Generando archivo TXT"})
            _backgroundCallback.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "Iniciando escritura de archivo TXT", .MssgGral = "Se estan escribiendo los registros en el archivo TXT.", .MssgDet = "Escribiendo datos en archivo TXT..."})
            ' --> Trabajar en la exportación del archivo
            If Not File.Exists(RutaSalida) Then
                Directory.CreateDirectory(RutaSalida)
            End If
            ' The template is written from embedded bytes when absent and deleted after a
            ' successful save, so each run starts from a fresh copy.
            If Not File.Exists(GenerarArchivo) Then
                CLS_FileAccess.WriteFile(GenerarArchivo, LocalizedResources.GetBytes03())
            End If
            Dim wb As SpreadsheetGear.IWorkbook = SpreadsheetGear.Factory.GetWorkbook(GenerarArchivo)
            Dim ws As SpreadsheetGear.IWorksheet = wb.Worksheets(0)
            ws.Cells("").Value = _companyTitle
            ' Only the cell values are copied; the DataTable's column names are not written.
            ws.Cells("").CopyFromDataTable(_reportTable, SpreadsheetGear.Data.SetDataFlags.NoColumnHeaders)
            ws.UsedRange.Columns.AutoFit()
            wb.SaveAs(path, SpreadsheetGear.FileFormat.Excel8)
            If Tipo Then
                CLS_Excel.OpenExcelFile(path)
            End If

            _backgroundCallback.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "Terminado", .MssgGral = "El archivo TXT se creó correctamente."})
            ' Delete errors are swallowed because "Terminado" has already been reported, so a
            ' locked template cannot turn a finished export into a failure.
            Try
                If File.Exists(GenerarArchivo) Then
                    File.Delete(GenerarArchivo)
                End If
            Catch : End Try

        Catch ex As Exception
            Me._backgroundCallback.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "Interrupción de Tarea", .MssgError = String.Format("No fue posible generar el archivo TXT. Descripción: {0}", ex.Message)})
        End Try
    End Sub
#End Region


End Class
