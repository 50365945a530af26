' Gives the DIOT report form its ribbon actions and its export helpers. It previews one invoice,
' downloads the XML of the selected rows, opens settings and reloads the configuration, marks or
' unmarks rows in bulk, and saves dtDiot as a pipe-delimited batch file or as an Excel workbook
' built from a template. LoadControls must run before any handler, because it creates Callback,
' DIOT_BAL and dtDiot, which the other methods share. Long work runs on threads started through
' Callback.RunMethod, and progress goes back through Callback.FireEvent with the steps LOAD,
' SHOWSPLASH, FINISHED or ERROR. The export buttons stay disabled until EnabledButtons finds rows
' in dtDiot.
Imports DevExpress.XtraBars
Imports LORVAVEX.EVRERA.Controls
Imports LORVAVEX.MINETRA.WinForms
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.DIOT
Imports LORVAVEX.EVRERA.BackgroundTask
Imports DevExpress.XtraPivotGrid
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks
Imports LORVAVEX.MINETRA.Satelites.Guardata.Classes
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.DIOT.Common
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects.DIOT
Imports LORVAVEX.EVRERA.BusinessLayer
Imports System.IO
Imports SpreadsheetGear
Imports LORVAVEX.MINETRA.WinForms.Common.Classes
Imports SpreadsheetGear.Data
Imports LORVAVEX.EVRERA
Imports DevExpress.XtraGrid.Views.Base
Imports LORVAVEX.MINETRA.LogicLayer.BusinessLayer
Imports LORVAVEX.MINETRA.LogicLayer.EntityObjects

Namespace Forms.DIOT
Partial Public Class DiotReportForm
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

    'Ribbon Buttons
    Private Sub PreviewBarButtonItem_ItemClick(sender As Object, e As ItemClickEventArgs) Handles PreviewBarButtonItem.ItemClick
        Try
            Dim SelectedRows As Integer() = FacturasGridView.GetSelectedRows()
            ' More than one selected row is rejected, exactly one goes on to the preview, and an
            ' empty or Nothing selection falls through to the closing message.
            If SelectedRows IsNot Nothing AndAlso SelectedRows.Length > 1 Then
                MessageBox.Show("Debe seleccionar solo un registro para poder visualizarlo.", "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
            ElseIf SelectedRows IsNot Nothing AndAlso SelectedRows.Length = 1 Then
                Dim uuid = FacturasGridView.GetRowCellValue(SelectedRows(0), "UUID").ToString()
                ' A UUID that is blank after trimming ends the handler silently, with no message
                ' shown.
                If Not String.IsNullOrEmpty(uuid.Trim()) Then
                    Dim Params = New List(Of String)()
                    Params.Add(uuid.Trim())
                    ' Params is a List(Of String), so the Integer flag is stored as the text "1"
                    ' or "0" through implicit conversion. It is "1" only when the configured
                    ' origin equals defaultOrigin.
                    If configInfo.configGeneral.OriginCFDI = defaultOrigin Then
                        Params.Add(1)
                    Else
                        Params.Add(0)
                    End If
                    ' The VERFACTURA option receives the trimmed UUID first and the origin flag
                    ' second.
                    Dim Option1 = New CLS_MenuOption("VERFACTURA")
                    Option1.ParameterList = Params
                    Option1.PerformOption()
                End If
            Else
                MessageBox.Show("Seleccione un registro", "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If

        Catch ex As Exception
            MessageBox.Show(String.Format("PreviewBarButtonItem_ItemClick: {0}", ex.Message), "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub
    Private Sub DownLoadXMLBarButtonItem_ItemClick(sender As Object, e As ItemClickEventArgs) Handles DownLoadXMLBarButtonItem.ItemClick
        Try
            Dim SelectedRows As Integer() = FacturasGridView.GetSelectedRows()
            ' An empty selection does nothing here and shows no message, unlike the preview
            ' handler.
            If SelectedRows IsNot Nothing AndAlso SelectedRows.Length > 0 Then
                Dim FilePath As String = CLS_Directory.SelectPath()
                ' An empty path from the folder picker shows the same message that the other
                ' handlers use for an empty selection.
                If Not String.IsNullOrEmpty(FilePath) Then
                    ' The selected rows are resolved to data rows before the thread starts, so changing
                    ' the selection or the grid during the download does not change which rows are saved.
                    Dim dtRows As DataRow() = Array.ConvertAll(Of Integer, DataRow)(SelectedRows, Function(r) FacturasGridView.GetDataRow(r))
                    ' The outer Try covers only the work done on the UI thread before this thread
                    ' starts. Any exception thrown inside the loop is not caught by it.
                    Callback.RunMethod(New Threading.Thread(New Threading.ThreadStart(Sub()
                                                                                           For x As Integer = 0 To SelectedRows.Length - 1
                                                                                               Dim dtRow As DataRow = dtRows(x)
                                                                                               ' A row with a null Uuid, AbsolutePath or FileXML is
                                                                                               ' skipped silently. Every other row passes its
                                                                                               ' stored path, the chosen folder and its file name
                                                                                               ' to DownloadFile.
                                                                                               If dtRow.IsNull("Uuid") = False AndAlso dtRow.IsNull("AbsolutePath") = False AndAlso dtRow.IsNull("FileXML") = False Then
                                                                                                   Dim fileXML = CStr(dtRow("FileXML"))
                                                                                                   Dim AbsolutePath = CStr(dtRow("AbsolutePath"))
                                                                                                   DIOT_BAL.DownloadFile(AbsolutePath, FilePath, fileXML)
                                                                                               End If
                                                                                           Next
                                                                                           ' FINISHED fires after the loop whatever was
                                                                                           ' skipped. For example, with three rows selected and
                                                                                           ' one null FileXML, two files are saved and success
                                                                                           ' is still reported.
                                                                                           Callback.FireEvent(New CLS_BackgroundResponseInfo() With {
                                                                                                              .StepCustom = "FINISHED",
                                                                                                              .MssgGral = "Archivo(s) guardado(s) correctamente"
                                                                                                              })
                                                                                       End Sub)))
                Else
                    MessageBox.Show("Seleccione un registro", "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format("DownLoadXMLBarButtonItem_ItemClick: {0}", ex.Message), "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub
    Private Sub DownLoadPDFBarButtonItem_ItemClick(sender As Object, e As ItemClickEventArgs) Handles DownLoadPDFBarButtonItem.ItemClick
        Try
            Dim SelectedRows As Integer() = FacturasGridView.GetSelectedRows()
            ' This handler does not check SelectedRows for Nothing, unlike the preview and XML
            ' handlers.
            If SelectedRows.Length > 0 Then
                Dim dtRows As DataRow() = Array.ConvertAll(Of Integer, DataRow)(SelectedRows, Function(r) FacturasGridView.GetDataRow(r))
                Callback.RunMethod(New Threading.Thread(New Threading.ThreadStart(Sub()
                                                                                      For x As Integer = 0 To SelectedRows.Length - 1
                                                                                          Dim dtRow As DataRow = dtRows(x)
                                                                                          Dim strReportFileName = CStr(dtRow("ReportFileName"))

                                                                                      Next
                                                                                  End Sub)))
            Else
                MessageBox.Show("Seleccione un registro", "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format("DownLoadPDFBarButtonItem_ItemClick: {0}", ex.Message), "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub
    Private Sub settingsBarButtonItem_ItemClick(sender As Object, e As ItemClickEventArgs) Handles settingsBarButtonItem.ItemClick
        Try

            Using frm As New DiotSettingsForm()
                ' The Using block disposes the dialog once it closes, whatever its result.
                frm.ShowDialog()
            End Using
            ' GetConfig runs after every close of the dialog, so configInfo always reflects the
            ' configuration file as it is on disk at that moment.
            GetConfig()
        Catch ex As Exception
            MessageBox.Show(String.Format("settingsBarButtonItem_ItemClick: {0}", ex.Message), "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    Private Sub MarcarTodosBarButtonItem_ItemClick(sender As Object, e As ItemClickEventArgs) Handles MarcarTodosBarButtonItem.ItemClick
        Try
            ' Each of the four mark and unmark handlers runs rowSelection on a background thread
            ' with its own code: 0, 1, 2 or 3. An exception in setup is rethrown with the handler
            ' name instead of being shown.
            Callback.RunMethod(New Threading.Thread(New System.Threading.ThreadStart(Sub()
                                                                                         rowSelection(0)
                                                                                     End Sub)))
        Catch ex As Exception
            Throw New Exception(String.Format("MarcarTodosBarButtonItem_ItemClick: {0}", ex.Message))
        End Try
    End Sub
    Private Sub DesmarcarTodosBarButtonItem_ItemClick(sender As Object, e As ItemClickEventArgs) Handles DesmarcarTodosBarButtonItem.ItemClick
        Try
            Callback.RunMethod(New Threading.Thread(New System.Threading.ThreadStart(Sub()
                                                                                         rowSelection(1)
                                                                                     End Sub)))
        Catch ex As Exception
            Throw New Exception(String.Format("DesmarcarTodosBarButtonItem_ItemClick: {0}", ex.Message))
        End Try
    End Sub
    Private Sub MarcarErroresBarButtonItem_ItemClick(sender As Object, e As ItemClickEventArgs) Handles MarcarErroresBarButtonItem.ItemClick
        Try
            Callback.RunMethod(New Threading.Thread(New System.Threading.ThreadStart(Sub()
                                                                                         rowSelection(2)
                                                                                     End Sub)))
        Catch ex As Exception
            Throw New Exception(String.Format("MarcarErroresBarButtonItem_ItemClick: {0}", ex.Message))
        End Try
    End Sub
    Private Sub DesmarcarErroresBarButtonItem_ItemClick(sender As Object, e As ItemClickEventArgs) Handles DesmarcarErroresBarButtonItem.ItemClick
        Try
            Callback.RunMethod(New Threading.Thread(New System.Threading.ThreadStart(Sub()
                                                                                         rowSelection(3)
                                                                                     End Sub)))
        Catch ex As Exception
            Throw New Exception(String.Format("DesmarcarErroresBarButtonItem_ItemClick: {0}", ex.Message))
        End Try
    End Sub

    'Grid
    Private Sub FacturasPivotGridControl_Click(sender As Object, e As EventArgs)

    End Sub
    Private Sub TipoComprobantePivotGridField_SummaryTypeChanged(sender As Object, e As EventArgs)
        Dim iTest = sender
        MessageBox.Show(sender)
    End Sub

    Private Sub LoadControls()
        Try
            FormNameBarStaticItem.Caption = Me.Name
            ProgramMessageBarStaticItem.Caption = PROCNASA.[GLOBAL].CONFIG.ProjectName

            ' The year list runs from 2014 through the current year inclusive, so in 2025 it has
            ' 12 entries.
            For i = 2014 To Date.Now.Year
                YearsComboBoxEdit.Properties.Items.Add(i)
            Next
            MonthsComboBoxEdit.Properties.Items.AddRange({"Enero", "Febrero", "Marzo", "Abril", "Mayo", "Junio", "Julio", "Agosto", "Septiembre", "Octubre", "Noviembre", "Diciembre"})
            ' Both defaults come from the previous month. In January 2025, AddMonths(-1) gives
            ' December 2024, which selects year 2024 and month index 11.
            YearsComboBoxEdit.EditValue = Date.Now.AddMonths(-1).Year
            MonthsComboBoxEdit.SelectedIndex = Date.Now.AddMonths(-1).Month - 1

            ' Callback and its GralCallBack handler are created here. SaveBatch, SaveExcel and the
            ' download and mark handlers all fire events through this object, so they depend on
            ' this line having run.
            Callback = New CLS_BackgroundCallBack()
            AddHandler Callback.GralCallBack, AddressOf CallBack_GralCallBack
            Splash = New CTRL_LoadingSplash(Me, CTRL_LoadingSplash.eLoadingType.Square, DevExpress.Utils.HorzAlignment.Default)

            ' DIOT_BAL is created here and is used by the XML download thread.
            DIOT_BAL = New CLS_DIOT_BAL()
            CompaniaBAL = New CLS_CompaniaBAL
            CompaniaInfo = CompaniaBAL.GetCompaniaInfo()
            CompanySimpleLabelItem.Text = String.Format("Datos de la empresa: {0} - {1}", CompaniaInfo.Rfc, CompaniaInfo.RazonSocial)

            ' LoadTable must come before FormatTable, because FormatTable binds dtDiot and looks
            ' up its columns by their upper-cased names.
            LoadTable()
            FormatTable()
            DisableButtons()
        Catch ex As Exception
            Throw New Exception(String.Format("LoadControls: {0}", ex.Message))
        End Try
    End Sub
    Private Sub GetConfig()
        Try
            ' Removing "<0>" leaves "ConfigurationDIOT.xml". As a relative path, it resolves
            ' against the current working directory.
            Dim ConfigFile = "ConfigurationDIOT<0>.xml".Replace("<0>", "")
            If File.Exists(ConfigFile) Then
                configInfo = CLS_ConfigDIOT_Info.Deserialize(ConfigFile)
            Else
                ' With no file present, the defaults set OriginCFDI to 0 and turn useContaNET off.
                configInfo = New CLS_ConfigDIOT_Info()
                configInfo.configGeneral.OriginCFDI = 0
                configInfo.configGeneral.useContaNET = False
            End If
        Catch ex As Exception
            Throw New Exception(String.Format("GetConfig: {0}", ex.Message))
        End Try
    End Sub
    Private Sub DisableButtons()
        ' GenerateDIOTButtonItem is turned off here, and EnabledButtons does not turn it back on.
        GenerateDIOTButtonItem.Enabled = False
        DIOTTabNavigationPage.Enabled = False
        SaveBatchBarButtonItem.Enabled = False
        SaveExcelBarButtonItem.Enabled = False
    End Sub
    Private Sub EnabledButtons()
        ' With no rows, this method changes nothing at all; it never disables controls. With rows,
        ' it also switches the tab pane to the DIOT page.
        If dtDiot IsNot Nothing AndAlso dtDiot.Rows.Count > 0 Then
            DIOTTabNavigationPage.Enabled = True
            OperacionTabPane.SelectedPage = DIOTTabNavigationPage
            SaveBatchBarButtonItem.Enabled = True
            SaveExcelBarButtonItem.Enabled = True
        End If
    End Sub

    Private Sub LoadTable()
        Try
            dtDiot = New DataTable()
            ' Text columns come first and Decimal tax columns second, all with upper-cased names.
            ' This order sets the field order of each batch line and of each Excel row from column
            ' A onward.
            For Each column In ColumnsDIOT
                dtDiot.Columns.Add(column.ToUpper(), GetType(String))
            Next
            For Each column In ColumnsDIOTIImpuestos
                dtDiot.Columns.Add(column.ToUpper(), GetType(Decimal))
            Next
        Catch ex As Exception
            Throw New Exception(String.Format("LoadTable: {0}", ex.Message))
        End Try
    End Sub
    Private Sub FormatTable()
        Try
            DIOTGridControl.DataSource = dtDiot
            ' The first column shows a row count. Each tax column shows whole currency values
            ' through "C0" and a currency-formatted sum in the footer.
            DIOTGridView.Columns(0).SummaryItem.SummaryType = DevExpress.Data.SummaryItemType.Count
            For Each column In ColumnsDIOTIImpuestos
                DIOTGridView.Columns(column.ToUpper()).DisplayFormat.FormatString = "C0"
                DIOTGridView.Columns(column.ToUpper()).DisplayFormat.FormatType = DevExpress.Utils.FormatType.Custom
                DIOTGridView.Columns(column.ToUpper()).SummaryItem.SummaryType = DevExpress.Data.SummaryItemType.Sum
                DIOTGridView.Columns(column.ToUpper()).SummaryItem.DisplayFormat = "{0:C}"
            Next
        Catch ex As Exception
            Throw New Exception(String.Format("FormatTable: {0}", ex.Message))
        End Try
    End Sub
    ''' <summary>
    ''' Runs on the caller's thread and reports through Callback events. A failure becomes an ERROR
    ''' event and is not thrown.
    ''' </summary>
    Private Sub SaveBatch(FilePath As String)
        Try
            Callback.FireEvent(New CLS_BackgroundResponseInfo() With {.StepCustom = "LOAD"})
            Callback.FireEvent(New CLS_BackgroundResponseInfo() With {.StepCustom = "SHOWSPLASH", .MssgGral = "Por favor, espere un momento...", .MssgDet = "Generando archivo batch"})

            ' StreamWriter replaces any existing file at FilePath.
            Using sw As New StreamWriter(FilePath)
                For Each dtRow As DataRow In dtDiot.Rows
                    ' Rows that ClearLine rejects are left out, so the file has only rows with at
                    ' least one positive amount.
                    If ClearLine(dtRow) Then
                        ' Values are joined by "|" and a trailing "|" is added. A row holding A, B
                        ' and 100 becomes "A|B|100|". DBNull values become empty fields, and
                        ' decimals are formatted with the current culture.
                        Dim RowString As String = String.Join("|", dtRow.ItemArray)
                        RowString = String.Format("{0}|", RowString)
                        sw.WriteLine(RowString)
                    End If
                Next
            End Using

            Callback.FireEvent(New CLS_BackgroundResponseInfo() With {.StepCustom = "FINISHED", .MssgGral = "Archivo guardado correctamente"})
        Catch ex As Exception
            Callback.FireEvent(New CLS_BackgroundResponseInfo() With {.StepCustom = "ERROR", .MssgError = String.Format("SaveBatch: {0}", ex.Message)})
        End Try
    End Sub
    ''' <summary>
    ''' Returns True as soon as one listed column holds a value greater than zero. Nulls, zeros and
    ''' negative values do not count, so a row whose only amount is a negative Devoluciones returns
    ''' False.
    ''' </summary>
    Private Function ClearLine(Row As DataRow) As Boolean
        Try
            ' These mixed-case names still find the upper-cased columns, because DataTable column
            ' lookup by name falls back to a case-insensitive match. A name with no column at all
            ' throws, and the exception is rewrapped with the method name.
            Dim Columns = {"Valor Actos 16%", "Valor Actos 15%", "IVANoAcreditable16%", "Valor Actos 11%", "Valor Actos 10%", "Valor Actos 8%", "IVANoAcreditable11%", "IVANoAcreditable8%", "ValorActosByS16%", "IVANoAcreditableImportacion16%", "ValorActosByS11%", "IVANoAcreditableImportacion11%", "ValorActosBySExentos", "Valor Actos 0%", "ActosExentos", "IVARetenido", "Devoluciones"}
            For Each col In Columns
                If IsDBNull(Row(col)) = False AndAlso Convert.ToDouble(Row(col)) > 0 Then
                    Return True
                End If
            Next
            Return False
        Catch ex As Exception
            Throw New Exception(String.Format("ClearLine: {0}", ex.Message))
        End Try
    End Function
    ''' <summary>
    ''' Fills a copy of the bundled template with Period and dtDiot, saves it to FilePath, and can
    ''' open the result. Progress and errors are reported through Callback.
    ''' </summary>
    Private Sub SaveExcel(FilePath As String, OpenFile As Boolean)
        Try
            Dim TemplatePath = New FileInfo("Temp/TemplateDIOT.xls").FullName
            Dim TempPath = New FileInfo("Temp/").FullName
            Callback.FireEvent(New CLS_BackgroundResponseInfo() With {.StepCustom = "LOAD"})
            Callback.FireEvent(New CLS_BackgroundResponseInfo() With {.StepCustom = "SHOWSPLASH", .MssgGral = "Por favor, espere un momento...", .MssgDet = "Exportando registros"})

            ' File.Exists returns False for a directory path, so CreateDirectory is called on
            ' every run. It does nothing when the folder already exists.
            If Not File.Exists(TempPath) Then
                Directory.CreateDirectory(TempPath)
            End If

            ' The template is written from the embedded resource whenever it is missing, which
            ' includes every run after the delete at the end of this method.
            If Not File.Exists(TemplatePath) Then
                LORVAVEX.MINETRA.WinForms.Common.Classes.CLS_FileAccess.WriteFile(TemplatePath, My.Resources.TemplateDIOT)
            End If

            Dim nWb As IWorkbook = Factory.GetWorkbook(TemplatePath)
            Dim nWks As IWorksheet = nWb.Worksheets(0)

            Dim nRng2 As IRange = nWks.Cells("C3")
            ' The period goes in C3 and the data starts at A6 without headers, so the template's
            ' own rows above A6 stay in place.
            nRng2.Value = Period

            Dim nRng As IRange = nWks.Cells("A6")
            ' Columns are copied in dtDiot's order, so changing ColumnsDIOT or
            ' ColumnsDIOTIImpuestos moves data between the template's columns.
            nRng.CopyFromDataTable(dtDiot, SetDataFlags.NoColumnHeaders)
            nWks.UsedRange.Columns.AutoFit()

            ' Excel8 writes the legacy .xls binary format, which matches the template's extension.
            nWb.SaveAs(FilePath, FileFormat.Excel8)

            ' The workbook is opened before FINISHED fires, so the splash stays up until that call
            ' returns.
            If OpenFile = True Then
                LORVAVEX.MINETRA.WinForms.Common.Classes.CLS_Excel.OpenExcelFile(FilePath)
            End If

            Callback.FireEvent(New CLS_BackgroundResponseInfo() With {.StepCustom = "FINISHED", .MssgGral = "Archivo guardado correctamente"})

            ' The template file is deleted after each save and any failure is ignored. Because the
            ' delete happens after FINISHED, an error here cannot turn a saved export into an
            ' ERROR report.
            Try
                If File.Exists(TemplatePath) Then File.Delete(TemplatePath)
            Catch ex As Exception
            End Try
        Catch ex As Exception
            Callback.FireEvent(New CLS_BackgroundResponseInfo() With {.StepCustom = "ERROR", .MssgError = String.Format("SaveExcel: {0}", ex.Message)})
        End Try
    End Sub
End Class
End Namespace
