' Drives a DIOT report screen: the user picks a year and month, and the handlers pass the real
' work (LoadData, IsValid, SaveBatch, SaveExcel, DownLoadXML, DownLoadPDF, rowSelection) to the
' shared Callback object, each wrapped in a new Thread. LoadControls must run before any handler,
' because it creates Callback, Splash, DIOT_BAL and the dtDiot table that the export and styling
' code read. dtDiot holds the DIOT rows that are exported to a pipe-delimited text file or to
' Excel. dtFacturasDiot and dsComercioExterior decide which grid rows are tinted. Background
' routines report progress by firing CLS_BackgroundResponseInfo steps such as LOAD, SHOWSPLASH,
' FINISHED and ERROR through Callback, which raises GralCallBack to CallBack_GralCallBack.
Imports LORVAVEX.EVRERA.GLOBAL
Imports LORVAVEX.EVRERA.BackgroundTask
Imports LORVAVEX.EVRERA.Controls
Imports LORVAVEX.EVRERA.Worker
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.WinForms
Imports DevExpress.Utils
Imports DevExpress.XtraBars
Imports DevExpress.XtraBars.Navigation
Imports DevExpress.XtraEditors
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.XtraGrid
Imports DevExpress.XtraGrid.Views.Grid
Imports LORVAVEX.MINETRA.Satelites.Guardata.Classes
Imports LORVAVEX.MINETRA.WinForms.Common.Classes
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.DIOT
Imports System.IO
Namespace Forms.DIOT
    Partial Public Class DiotReportForm2
        Inherits eBookGeneralRibbonForm

#Region " Declarations "


#End Region

#Region " Events "

        ''' <summary>
        ''' Loads payments ("pagos") for the chosen period. The month is SelectedIndex + 1, so index
        ''' 0 (Enero) gives 1 and index 11 (Diciembre) gives 12. Period becomes the month text, then
        ''' " de ", then the year text. The invoice page is selected and the DIOT page and export
        ''' buttons are disabled first, so they stay off until EnabledButtons finds rows in dtDiot.
        ''' </summary>
        Private Sub SearchSimpleButton_Click(sender As Object, e As EventArgs) Handles SearchSimpleButton.Click
            Try

                Dim year As Integer
                Dim month As Integer
                Dim typeComp As String
                ' CInt throws if no year is selected or the value is not numeric; the Catch below
                ' shows that as an error box.
                year = CInt(Me.YearsComboBoxEdit.EditValue)
                month = Me.MonthsComboBoxEdit.SelectedIndex + 1
                typeComp = "pagos"
                Period = String.Format("{0} de {1}", MonthsComboBoxEdit.Text, YearsComboBoxEdit.Text)
                OperacionTabPane.SelectedPage = FacturasTabNavigationPage
                DisableButtons()

                ' year, month and typeComp are locals captured by the lambda, so the thread uses
                ' the values read here on the UI thread rather than reading the combo boxes later.
                Call Callback.RunMethod(New Threading.Thread(Sub() LoadData(year, month, typeComp)))

            Catch ex As Exception
                MessageBox.Show($"SearchSimpleButton_Click: {ex.Message}", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End Sub

        ''' <summary>
        ''' Same reading of the period as the search button, but requests the "DIOT" type. It
        ''' neither switches tabs nor disables the buttons before loading.
        ''' </summary>
        Private Sub GenerateDIOTButtonItem_ItemClick_1(sender As Object, e As ItemClickEventArgs) Handles GenerateDIOTButtonItem.ItemClick
            Try

                Dim year As Integer
                Dim month As Integer
                Dim typeComp As String
                year = CInt(YearsComboBoxEdit.EditValue)
                month = MonthsComboBoxEdit.SelectedIndex + 1
                typeComp = "DIOT"
                Period = String.Format("{0} de {1}", MonthsComboBoxEdit.Text, YearsComboBoxEdit.Text)
                Call Callback.RunMethod(New Threading.Thread(Sub() LoadData(year, month, typeComp)))

            Catch ex As Exception
                MessageBox.Show($"SearchSimpleButton_Click: {ex.Message}", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End Sub

        ''' <summary>
        ''' Exports dtDiot as a batch text file, only when it has at least one row. The dialog
        ''' proposes FileName plus ".txt", and an empty returned path is treated as a cancelled
        ''' dialog, so nothing is written.
        ''' </summary>
        Private Sub SaveBatchBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles SaveBatchBarButtonItem.ItemClick
            Try
                If dtDiot IsNot Nothing AndAlso dtDiot.Rows.Count > 0 Then
                    Dim FilePath As String = CLS_FileAccess.PerformSaveFileDialog("Guardar archivo", "Documentos de texto (*.txt)|*.txt", ".txt", $"{FileName}.txt")
                    If Not String.IsNullOrEmpty(FilePath) Then
                        Call Callback.RunMethod(New Threading.Thread(Sub() SaveBatch(FilePath)))
                    End If
                Else
                    MessageBox.Show("No se encontrarón Facturas validas para generar el archivo Batch", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End If
            Catch ex As Exception
                MessageBox.Show($"SaveBatchBarButtonItem_ItemClick: {ex.Message}", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End Sub

        ''' <summary>
        ''' Same guard and dialog flow as the batch export, but for an .xls file. SaveExcel receives
        ''' True as its second argument.
        ''' </summary>
        Private Sub SaveExcelBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles SaveExcelBarButtonItem.ItemClick
            Try
                If dtDiot IsNot Nothing AndAlso dtDiot.Rows.Count > 0 Then
                    Dim FilePath As String = CLS_FileAccess.PerformSaveFileDialog("Guardar archivo", "Libro de Excel (*.xls)|*.xls", ".xls", $"{FileName}.xls")
                    If Not String.IsNullOrEmpty(FilePath) Then
                        Call Callback.RunMethod(New Threading.Thread(Sub() SaveExcel(FilePath, True)))
                    End If
                Else
                    MessageBox.Show("No se encontrarón Facturas validas para generar el archivo excel", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End If
            Catch ex As Exception
                MessageBox.Show($"SaveExcelBarButtonItem_ItemClick: {ex.Message}", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End Sub

        ''' <summary>
        ''' Paints invoice rows whose HasError cell equals 1 in salmon. Negative row handles, which
        ''' DevExpress uses for group and special rows, are skipped. The comparison is late-bound on
        ''' an Object value, and any exception is swallowed by the empty Catch, so such a row keeps
        ''' its default look.
        ''' </summary>
        Private Sub FacturasGridView_RowStyle(sender As Object, e As RowStyleEventArgs) Handles FacturasGridView.RowStyle
            Try
                If dtFacturasDiot IsNot Nothing AndAlso dtFacturasDiot.Rows.Count > 0 Then
                    If e.RowHandle >= 0 Then
                        If FacturasGridView.GetRowCellValue(e.RowHandle, "HasError") = 1 Then
                            e.Appearance.BackColor = Color.Salmon
                        End If
                    End If
                End If
            Catch
            End Try
        End Sub

        ''' <summary>
        ''' Paints foreign-trade rows whose Aplica cell equals 0 in salmon. The guard requires the
        ''' DataSet to have at least one table with rows, and errors are swallowed as in the invoice
        ''' grid.
        ''' </summary>
        Private Sub ComercioExteriorGridView_RowStyle(sender As Object, e As RowStyleEventArgs) Handles ComercioExteriorGridView.RowStyle
            Try
                If dsComercioExterior IsNot Nothing AndAlso dsComercioExterior.Tables.Count > 0 AndAlso dsComercioExterior.Tables(0).Rows.Count > 0 Then
                    If e.RowHandle >= 0 Then
                        If ComercioExteriorGridView.GetRowCellValue(e.RowHandle, "Aplica") = 0 Then
                            e.Appearance.BackColor = Color.Salmon
                        End If
                    End If
                End If
            Catch
            End Try
        End Sub

        ''' <summary>
        ''' Shows the XML of exactly one selected invoice: more than one selection and no selection
        ''' each get their own message. The XML comes from CLS_gMaestraBAL.GetXML when the
        ''' configured OriginCFDI equals defaultOrigin, otherwise from DIOT_BAL.getXMLAuditaNet.
        ''' </summary>
        Private Sub ShowXMLBarButtonItem_ItemClick(sender As Object, e As ItemClickEventArgs) Handles ShowXMLBarButtonItem.ItemClick
            Try
                Dim Fila = FacturasGridView.GetSelectedRows()
                If Fila IsNot Nothing AndAlso Fila.Length > 1 Then
                    MessageBox.Show("Debe seleccionar solo un registro para poder visualizarlo.", "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
                ElseIf Fila IsNot Nothing AndAlso Fila.Length = 1 Then
                    ' ToString on the cell value throws if the row has no UUID value; the Catch
                    ' turns that into an information box.
                    Dim uuid As String = FacturasGridView.GetRowCellValue(Fila(0), "UUID").ToString
                    If Not String.IsNullOrEmpty(uuid.Trim) Then
                        Using form As New XmlViewForm
                            Dim gmaestra As New Facturak.Entity.CLS_gMaestraInfo
                            Dim gMaestraBAL As New Core.BusinessLayer.CLS_gMaestraBAL
                            If configInfo.configGeneral.OriginCFDI = defaultOrigin Then
                                gmaestra.XML = gMaestraBAL.GetXML(uuid)
                            Else
                                gmaestra.XML = DIOT_BAL.getXMLAuditaNet(uuid)
                            End If
                            ' Trim before comparing with String.Empty also rejects XML made only
                            ' of whitespace. The thrown message reaches the user through the Catch
                            ' below, and the viewer form is never shown.
                            If String.IsNullOrEmpty(gmaestra.XML) OrElse String.Compare(gmaestra.XML.Trim, String.Empty, True) = 0 Then
                                Throw New Exception("El registro seleccionado no contiene el XML. Algunas ocaciones el SAT no regresa el XML verifique el UUID seleccionado en el portal de contribuyente del SAT.")
                            End If
                            form.gMaestraInfo = gmaestra
                            form.ShowDialog()
                        End Using
                    Else
                        MessageBox.Show("No se encontró la factura a visualizar", "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                Else
                    MessageBox.Show("Debe seleccionar por lo menos un registro para poder visualizarlo.", "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            Catch ex As Exception
                MessageBox.Show(String.Format(ex.Message), "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End Try
        End Sub

        ''' <summary>
        ''' Include and exclude both call IsValid off the UI thread, with True for include and False
        ''' for exclude.
        ''' </summary>
        Private Sub IncludeBarButtonItem_ItemClick(sender As Object, e As ItemClickEventArgs) Handles IncludeBarButtonItem.ItemClick
            Call Callback.RunMethod(New Threading.Thread(Sub() IsValid(True)))
        End Sub

        Private Sub ExcludeBarButtonItem_ItemClick(sender As Object, e As ItemClickEventArgs) Handles ExcludeBarButtonItem.ItemClick
            Call Callback.RunMethod(New Threading.Thread(Sub() IsValid(False)))
        End Sub

        ''' <summary>
        ''' Same action as IncludeBarButtonItem_ItemClick; it has no Handles clause, so it runs only
        ''' where it is attached to an event elsewhere.
        ''' </summary>
        Private Sub IncludeSimpleButton_Click(sender As Object, e As EventArgs)
            Call Callback.RunMethod(New Threading.Thread(Sub() IsValid(True)))
        End Sub

        Private Sub ExcludeSimpleButton_Click(sender As Object, e As EventArgs)
            Call Callback.RunMethod(New Threading.Thread(Sub() IsValid(False)))
        End Sub

        ''' <summary>
        ''' Opens the "VERFACTURA" menu option for one selected invoice. Its parameter list is the
        ''' trimmed UUID followed by 1 when OriginCFDI equals defaultOrigin, else 0; each number is
        ''' stored as its string form, "1" or "0". A blank UUID does nothing and shows no message.
        ''' </summary>
        Private Sub PreviewBarButtonItem_ItemClick(sender As Object, e As ItemClickEventArgs) Handles PreviewBarButtonItem.ItemClick
            Try
                Dim Fila = FacturasGridView.GetSelectedRows()
                If Fila IsNot Nothing AndAlso Fila.Length > 1 Then
                    MessageBox.Show("Debe seleccionar solo un registro para poder visualizarlo.", "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
                ElseIf Fila IsNot Nothing AndAlso Fila.Length = 1 Then
                    Dim uuid As String = FacturasGridView.GetRowCellValue(Fila(0), "UUID").ToString
                    If Not String.IsNullOrEmpty(uuid.Trim) Then
                        Dim list As New List(Of String)
                        list.Add(uuid.Trim)

                        If configInfo.configGeneral.OriginCFDI = defaultOrigin Then
                            list.Add(1)
                        Else
                            list.Add(0)
                        End If

                        Dim OPT As CLS_MenuOption
                        OPT = New CLS_MenuOption("VERFACTURA")
                        OPT.ParameterList = list
                        OPT.PerformOption()
                    End If
                Else
                    MessageBox.Show("Seleccione un registro", "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            Catch ex As Exception
                MessageBox.Show($"PreviewBarButtonItem_ItemClick: {ex.Message}", "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End Try
        End Sub

        ''' <summary>
        ''' Downloads the XML of every selected row into a folder chosen by the user. With no
        ''' selection it returns silently. If the folder dialog returns an empty path, the
        ''' "Seleccione un registro" message is shown.
        ''' </summary>
        Private Sub DownLoadXMLBarButtonItem_ItemClick(sender As Object, e As ItemClickEventArgs) Handles DownLoadXMLBarButtonItem.ItemClick
            Try
                Dim FilaArray = FacturasGridView.GetSelectedRows()
                If FilaArray Is Nothing OrElse FilaArray.Length <= 0 Then Return
                Dim RutaDescarga As String = CLS_Directory.SelectPath()
                If Not String.IsNullOrEmpty(RutaDescarga) Then
                    Call Callback.RunMethod(New Threading.Thread(Sub() DownLoadXML(FilaArray, RutaDescarga)))
                Else
                    MessageBox.Show("Seleccione un registro", "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            Catch ex As Exception
                MessageBox.Show($"DownLoadXMLBarButtonItem_ItemClick: {ex.Message}", "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End Try
        End Sub

        ''' <summary>
        ''' Downloads PDFs for all selected rows on a background thread, or asks the user to select
        ''' a row when none is selected.
        ''' </summary>
        Private Sub DownLoadPDFBarButtonItem_ItemClick(sender As Object, e As ItemClickEventArgs) Handles DownLoadPDFBarButtonItem.ItemClick
            Try
                Dim FilaArray = FacturasGridView.GetSelectedRows()
                If FilaArray.Length > 0 Then
                    Call Callback.RunMethod(New Threading.Thread(Sub() DownLoadPDF(FilaArray)))
                Else
                    MessageBox.Show("Seleccione un registro", "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            Catch ex As Exception
                MessageBox.Show($"DownLoadPDFBarButtonItem_ItemClick: {ex.Message}", "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End Try
        End Sub

        ''' <summary>
        ''' GetConfig runs after the dialog closes whatever the dialog result, so configInfo is
        ''' re-read from disk or rebuilt with defaults.
        ''' </summary>
        Private Sub settingsBarButtonItem_ItemClick(sender As Object, e As ItemClickEventArgs) Handles settingsBarButtonItem.ItemClick
            Try
                Using frm As New DiotSettingsForm
                    frm.ShowDialog()
                End Using
                GetConfig()
            Catch ex As Exception
                MessageBox.Show($"settingsBarButtonItem_ItemClick: {ex.Message}", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End Sub

        ''' <summary>
        ''' The four mark and unmark handlers pass codes 0 to 3 to rowSelection, in this order: mark
        ''' all, unmark all, mark errors, unmark errors. Changing a code here requires the matching
        ''' branch in rowSelection to change too. Exceptions are rethrown with the handler name
        ''' added.
        ''' </summary>
        Private Sub MarcarTodosBarButtonItem_ItemClick(sender As Object, e As ItemClickEventArgs) Handles MarcarTodosBarButtonItem.ItemClick
            Try
                Callback.RunMethod(New Threading.Thread(Sub() rowSelection(0)))
            Catch ex As Exception
                Throw New Exception($"MarcarTodosBarButtonItem_ItemClick: {ex.Message}")
            End Try
        End Sub

        Private Sub DesmarcarTodosBarButtonItem_ItemClick(sender As Object, e As ItemClickEventArgs) Handles DesmarcarTodosBarButtonItem.ItemClick
            Try
                Callback.RunMethod(New Threading.Thread(Sub() rowSelection(1)))
            Catch ex As Exception
                Throw New Exception($"DesmarcarTodosBarButtonItem_ItemClick: {ex.Message}")
            End Try
        End Sub

        Private Sub MarcarErroresBarButtonItem_ItemClick(sender As Object, e As ItemClickEventArgs) Handles MarcarErroresBarButtonItem.ItemClick
            Try
                Callback.RunMethod(New Threading.Thread(Sub() rowSelection(2)))
            Catch ex As Exception
                Throw New Exception($"MarcarErroresBarButtonItem_ItemClick: {ex.Message}")
            End Try
        End Sub

        Private Sub DesmarcarErroresBarButtonItem_ItemClick(sender As Object, e As ItemClickEventArgs) Handles DesmarcarErroresBarButtonItem.ItemClick
            Try
                Callback.RunMethod(New Threading.Thread(Sub() rowSelection(3)))
            Catch ex As Exception
                Throw New Exception($"DesmarcarErroresBarButtonItem_ItemClick: {ex.Message}")
            End Try
        End Sub

        Private Sub FacturasPivotGridControl_Click(sender As Object, e As EventArgs)

        End Sub
#End Region

#Region " Functions "

        ''' <summary>
        ''' Fills the year list from 2014 to the current year and preselects the previous month.
        ''' AddMonths(-1) rolls January back to December of the prior year, e.g. in January of year
        ''' Y the year becomes Y-1 and the month index 11.
        ''' </summary>
        Private Sub LoadControls()
            Try
                Me.FormNameBarStaticItem.Caption = Me.Name
                Me.ProgramMessageBarStaticItem.Caption = CONFIG.ProjectName

                Dim yearCurrent As Date = Date.Now
                Dim year As Integer = yearCurrent.Year

                For i As Integer = 2014 To year
                    YearsComboBoxEdit.Properties.Items.Add(i)
                Next

                Me.MonthsComboBoxEdit.Properties.Items.AddRange(New String() {
                                                                "Enero",
                                                                "Febrero",
                                                                "Marzo",
                                                                "Abril",
                                                                "Mayo",
                                                                "Junio",
                                                                "Julio",
                                                                "Agosto",
                                                                "Septiembre",
                                                                "Octubre",
                                                                "Noviembre",
                                                                "Diciembre"})

                ' The years were added as Integer items, and the value set here is an Integer too,
                ' so it matches one of the list entries.
                Me.YearsComboBoxEdit.EditValue = Date.Now.AddMonths(-1).Year
                Me.MonthsComboBoxEdit.SelectedIndex = Date.Now.AddMonths(-1).Month - 1
                ' Callback and its GralCallBack handler must exist before any button starts
                ' background work, because every background routine reports through
                ' Callback.FireEvent.
                Callback = New CLS_BackgroundCallBack
                AddHandler Callback.GralCallBack, AddressOf CallBack_GralCallBack


                Splash = New CTRL_LoadingSplash(Me, CTRL_LoadingSplash.eLoadingType.Regular, HorzAlignment.Default)

                DIOT_BAL = New CLS_DIOT_BAL

                CompaniaBAL = New eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL
                CompaniaInfo = CompaniaBAL.GetCompaniaInfo
                Me.CompanySimpleLabelItem.Text = $"Datos de la empresa: {CompaniaInfo.Rfc} - {CompaniaInfo.RazonSocial}"

                ' LoadTable must come before FormatTable, which binds dtDiot to the grid and looks
                ' its columns up by their upper-case names.
                LoadTable()
                FormatTable()
                DisableButtons()
            Catch ex As Exception
                Throw New Exception($"LoadControls: {ex.Message}")
            End Try
        End Sub

        ''' <summary>
        ''' Loads ConfigurationDIOT.xml, a relative path resolved against the process's current
        ''' directory; the Replace only strips the "&lt;0&gt;" marker. When the file is missing,
        ''' defaults are built in memory (OriginCFDI = defaultOrigin, useContaNET = False) and
        ''' nothing is written to disk.
        ''' </summary>
        Private Sub GetConfig()
            Try
                Dim FilePath As String = "ConfigurationDIOT<0>.xml".Replace("<0>", "")
                If IO.File.Exists(FilePath) Then
                    configInfo = Core.EntityObjects.DIOT.CLS_ConfigDIOT_Info.Deserialize(FilePath)
                Else
                    configInfo = New Core.EntityObjects.DIOT.CLS_ConfigDIOT_Info
                    configInfo.configGeneral.OriginCFDI = defaultOrigin
                    configInfo.configGeneral.useContaNET = False
                End If
            Catch ex As Exception
                Throw New Exception($"GetConfig: {ex.Message}")
            End Try
        End Sub

        ''' <summary>
        ''' Turns off the DIOT tab and the generate and export actions; called on load and before
        ''' each search.
        ''' </summary>
        Private Sub DisableButtons()
            Me.GenerateDIOTButtonItem.Enabled = False
            Me.DIOTTabNavigationPage.Enabled = False
            Me.SaveBatchBarButtonItem.Enabled = False
            Me.SaveExcelBarButtonItem.Enabled = False
        End Sub

        ''' <summary>
        ''' Re-enables only the DIOT tab and the two export buttons, and switches to the DIOT tab,
        ''' and only when dtDiot has rows. GenerateDIOTButtonItem is not re-enabled here.
        ''' </summary>
        Private Sub EnabledButtons()
            If dtDiot IsNot Nothing AndAlso dtDiot.Rows.Count > 0 Then
                Me.DIOTTabNavigationPage.Enabled = True
                Me.OperacionTabPane.SelectedPage = DIOTTabNavigationPage
                Me.SaveBatchBarButtonItem.Enabled = True
                Me.SaveExcelBarButtonItem.Enabled = True
            End If
        End Sub

        ''' <summary>
        ''' Rebuilds dtDiot with the ColumnsDIOT names as String columns, followed by the
        ''' ColumnsDIOTIImpuestos names as Decimal columns, all in upper case. This column order is
        ''' also the field order of each batch line, because SaveBatch joins Row.ItemArray.
        ''' </summary>
        Private Sub LoadTable()
            Try
                dtDiot = New DataTable
                For Each column In ColumnsDIOT
                    dtDiot.Columns.Add(column.ToUpper, GetType(String))
                Next
                For Each column In ColumnsDIOTIImpuestos
                    dtDiot.Columns.Add(column.ToUpper, GetType(Decimal))
                Next

            Catch ex As Exception
                Throw New Exception($"LoadTable: {ex.Message}")
            End Try
        End Sub

        ''' <summary>
        ''' The first column shows a row count. Each tax column displays as currency with no
        ''' decimals ("C0") and sums with the default currency format. A tax name missing from the
        ''' grid makes Columns(...) return Nothing, and the resulting exception is rethrown with the
        ''' prefix "FormatTable".
        ''' </summary>
        Private Sub FormatTable()
            Try
                DIOTGridControl.DataSource = dtDiot
                DIOTGridView.Columns(0).SummaryItem.SummaryType = DevExpress.Data.SummaryItemType.Count
                For Each column In ColumnsDIOTIImpuestos
                    DIOTGridView.Columns(column.ToUpper).DisplayFormat.FormatString = "C0"
                    DIOTGridView.Columns(column.ToUpper).DisplayFormat.FormatType = DevExpress.Utils.FormatType.Custom
                    DIOTGridView.Columns(column.ToUpper).SummaryItem.SummaryType = DevExpress.Data.SummaryItemType.Sum
                    DIOTGridView.Columns(column.ToUpper).SummaryItem.DisplayFormat = "{0:C}"
                Next
            Catch ex As Exception
                Throw New Exception($"FormatTable: {ex.Message}")
            End Try
        End Sub

        ''' <summary>
        ''' Runs on a background thread, so it talks to the UI only through Callback events: LOAD
        ''' and SHOWSPLASH before writing, then FINISHED on success or ERROR carrying the message.
        ''' The Using block closes the file even when writing fails.
        ''' </summary>
        Private Sub SaveBatch(FilePath As String)
            Try
                Callback.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "LOAD"})
                Callback.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "SHOWSPLASH", .MssgGral = "Por favor, espere un momento...", .MssgDet = "Generando archivo batch"})
                Using sw As New StreamWriter(FilePath)
                    For Each Row As DataRow In dtDiot.Rows

                        ' Rows with no positive amount are left out of the file, so the line count
                        ' can be smaller than dtDiot.Rows.Count.
                        If ClearLine(Row) Then
                            ' DBNull fields become empty strings in Join, and a trailing pipe is
                            ' added to every line. For example, values A, B and 100 give
                            ' "A|B|100|", and a null middle value gives "A||100|".
                            Dim Linea As String = String.Join("|", Row.ItemArray)
                            Linea = $"{Linea}|"
                            sw.WriteLine(Linea)
                        End If

                    Next
                End Using
                Callback.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "FINISHED", .MssgGral = "Archivo guardado correctamente"})
            Catch ex As Exception
                Callback.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "ERROR", .MssgError = $"SaveBatch: {ex.Message}"})
            End Try
        End Sub

        ''' <summary>
        ''' Returns True as soon as any listed amount column is non-null and greater than zero. A
        ''' row whose amounts are all null, zero or negative returns False. For example, a row with
        ''' only Devoluciones = 50 returns True. The mixed-case names here still find the upper-case
        ''' columns, because DataTable name lookup falls back to a case-insensitive match. A listed
        ''' name with no column at all throws, and the error is rethrown with the prefix
        ''' "ClearLine".
        ''' </summary>
        Private Function ClearLine(Row As DataRow) As Boolean
            Try
                Dim CamposImportes As String() = {"Valor Actos 16%", "Valor Actos 15%", "IVANoAcreditable16%", "Valor Actos 11%", "Valor Actos 10%", "Valor Actos 8%", "IVANoAcreditable11%", "IVANoAcreditable8%", "ValorActosByS16%", "IVANoAcreditableImportacion16%", "ValorActosByS11%", "IVANoAcreditableImportacion11%", "ValorActosBySExentos", "Valor Actos 0%", "ActosExentos", "IVARetenido", "Devoluciones"}
                For Each ColumnName In CamposImportes
                    If Not IsDBNull(Row(ColumnName)) Then
                        Dim campo = Convert.ToDouble(Row(ColumnName))
                        If campo > 0 Then
                            Return True
                        End If
                    End If

                Next
                Return False
            Catch ex As Exception
                Throw New Exception($"ClearLine: {ex.Message}")
            End Try
        End Function

        ''' <summary>
        ''' Shows the pivot field's ToString text in a message box each time its summary type
        ''' changes.
        ''' </summary>
        Private Sub TipoComprobantePivotGridField_SummaryTypeChanged(sender As Object, e As EventArgs) Handles TipoComprobantePivotGridField.SummaryTypeChanged
            Dim value = sender
            MessageBox.Show(sender.ToString())
        End Sub


#End Region

    End Class
End Namespace
