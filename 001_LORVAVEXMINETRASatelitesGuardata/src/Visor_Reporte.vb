' Shows a paged grid of SAT receipts for a date range and origin, and exports that range to an
' Excel workbook. The caller fills the connection, date, origin and seal properties before the
' form loads. Each query first asks CargaReporte for a summary row with the row and page counts,
' which Paginado turns into the page combo, and then for the rows of one 1000-row page. Export
' runs on a background thread, fetching one day at a time and reporting its steps through CallBack
' events that CallBack_GralCallBack maps onto the splash and cursor.
Imports System
Imports System.IO
Imports System.Data
Imports System.Drawing
Imports System.Threading
Imports System.Windows.Forms
Imports DevExpress.XtraBars
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraLayout
Imports DevExpress.XtraTreeList
Imports DevExpress.XtraTreeList.Columns

Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.Entities

Imports LORVAVEX.MINETRA.WinForms

Imports LORVAVEX.EVRERA.BackgroundTask
Imports LORVAVEX.EVRERA.Controls

Imports SpreadsheetGear
Imports LORVAVEX.EVRERA.BusinessLayer


Public Class Visor_Reporte
    Inherits eBookGeneralRibbonForm

#Region "Miembros"
    Public Enum SatelliteType

        Guardata
        AuditaNET
    End Enum

    Public CurrentSatellite As SatelliteType
    Private m_gMaestraBAL As CLS_gMaestraBAL
    ''' <summary>
    ''' CallBack and Splash are created in Load, and ExportToExcel uses both, so an export depends
    ''' on Load having run.
    ''' </summary>
    Private CallBack As CLS_BackgroundCallBack
    Private Splash As CTRL_LoadingSplash
    Private Datos As DataTable
    Private ConexionBd As String
    Private Fecha_inicio As DateTime
    Private Fecha_fin As DateTime
    Private Origen As String
    Private Sellos As String
    ''' <summary>
    ''' Gate for the page combo. While it is False, the next SelectedIndexChanged is swallowed and
    ''' the gate reopens, instead of reloading the grid. It starts False, so the first selection
    ''' change does not fire a query.
    ''' </summary>
    Dim EventoCombo As Boolean = False
#End Region

#Region "Propiedades"
    ''' <summary>
    ''' These are inputs set by the caller before the form is shown. Queries use ConexionBd, the two
    ''' dates and Origen, and only the export uses Sellos.
    ''' </summary>
    Public Property _Datos() As DataTable
        Get
            Return Datos
        End Get
        Set(ByVal value As DataTable)
            Datos = value
        End Set
    End Property

    Public Property _ConexionBd() As String
        Get
            Return ConexionBd
        End Get
        Set(ByVal value As String)
            ConexionBd = value
        End Set
    End Property

    Public Property _Fecha_inicio() As DateTime
        Get
            Return Fecha_inicio
        End Get
        Set(ByVal value As DateTime)
            Fecha_inicio = value
        End Set
    End Property

    Public Property _Fecha_fin() As DateTime
        Get
            Return Fecha_fin
        End Get
        Set(ByVal value As DateTime)
            Fecha_fin = value
        End Set
    End Property
    Public Property _Origen() As String
        Get
            Return Origen
        End Get
        Set(ByVal value As String)
            Origen = value
        End Set
    End Property
    Public Property _Sellos() As String
        Get
            Return Sellos
        End Get
        Set(ByVal value As String)
            Sellos = value
        End Set
    End Property

#End Region

#Region "Eventos"


    Private Sub Visor_Reporte_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' bStart and bEnableEvents are both cleared while loading and restored in Finally, even on
        ' error or when the form closes for lack of data.
        If bStart = True Then
            bStart = False
            If bEnableEvents Then
                bEnableEvents = False
                Cursor = Cursors.WaitCursor
                Try

                    Splash = New CTRL_LoadingSplash(Me, CTRL_LoadingSplash.eLoadingType.eCircleColors, DevExpress.Utils.HorzAlignment.Default)
                    CallBack = New CLS_BackgroundCallBack
                    AddHandler CallBack.GralCallBack, AddressOf CallBack_GralCallBack
                    ' Count 0 returns the summary row with Filas and Paginas that Paginado reads,
                    ' and Count 1 returns the rows of page 1 with a page size of 1000. Paginado
                    ' runs first so the combo is rebuilt with the gate closed.
                    Paginado(CargaReporte(ConexionBd, "1", "1000", 0, Fecha_inicio, Fecha_fin, Origen))
                    Datos = CargaReporte(ConexionBd, "1", "1000", 1, Fecha_inicio, Fecha_fin, Origen)
                    If Datos IsNot Nothing AndAlso Datos.Rows.Count > 0 Then
                        GridControl1.DataSource = Datos
                        GridControl1.Refresh()

                    Else
                        MessageBox.Show("No se encontró información en el periodo seleccionado.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        ' Execution still falls through to set the date editors and to the Finally
                        ' after Close is called.
                        Me.Close()
                    End If

                    FechaInicio.EditValue = _Fecha_inicio
                    FechaFin.EditValue = _Fecha_fin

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

    Private Sub CallBack_GralCallBack(sender As Object, e As CLS_BackgroundResponse)
        Try

            ' ExportToExcel fires its steps in this order: SHOWLOADING, one PROGRESS per day,
            ' FINISHED after the loop, ERROR if an exception is caught, and HIDESPLASH last from
            ' its Finally.
            Select Case e.Response.StepCustom

                Case ("SHOWSPLASH")

                    Splash.Show(e.Response.MssgGral, e.Response.MssgDet)

                Case ("HIDESPLASH")

                    Splash.Hide()

                Case ("SHOWLOADING")

                    Cursor = Cursors.WaitCursor
                    bEnableEvents = True
                    Splash.SetProgressValue(0)
                    Splash.Show("Espere un momento", "Procesando...")

                Case ("PROGRESS")

                    ' StrValue arrives as day, month name and year joined by hyphens.
                    Splash.SetDescription(String.Format("Procesando registros del {0}", e.Response.StrValue))

                Case ("ERROR")
                    bEnableEvents = True
                    Splash.Hide()
                    MessageBox.Show(e.Response.StrValue, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)

                Case ("FINISHED")
                    bEnableEvents = False
                    Cursor = Cursors.Default
                    Splash.Hide()

            End Select

        Catch ex As Exception
            MessageBox.Show(String.Format("CallBack_GralCallBack: {0}", ex.Message), "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub CB_Pagina_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CB_Pagina.SelectedIndexChanged


        Try
            ' The page is reloaded only while the gate is open. A swallowed change reopens the
            ' gate, so later choices by the user load their page.
            If EventoCombo Then
                Ejecuta()
            Else
                EventoCombo = True
            End If
        Catch ex As Exception
            Throw New Exception(String.Format("CB_Pagina_SelectedIndexChanged: {0}", ex.Message))
        End Try
    End Sub


#End Region

#Region "Metodos"
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Btt_ejecutar.Click

        Try
            ' This is the same two-query sequence as Load, but it uses the dates in the editors.
            ' Unlike Load, an empty result leaves the form open, and the grid keeps its previous
            ' rows.
            Paginado(CargaReporte(ConexionBd, "1", "1000", 0, FechaInicio.EditValue, FechaFin.EditValue, Origen))
            Datos = CargaReporte(ConexionBd, "1", "1000", 1, FechaInicio.EditValue, FechaFin.EditValue, Origen)
            If Datos IsNot Nothing AndAlso Datos.Rows.Count > 0 Then
                GridControl1.DataSource = Datos
                GridControl1.Refresh()
            Else
                MessageBox.Show("No se encontró información en el periodo seleccionado.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If

        Catch ex As Exception
            Throw New Exception(String.Format("Button1_Click: {0}", ex.Message))
        End Try
      
    End Sub

    Public Sub OrigenDatos(ByVal Datos As DataSet)

    End Sub

    Private Sub Ejecuta()

        ' SelectedItem is the Integer page number that Paginado added, passed where a String is
        ' expected. The page size must match the 1000 used for the count query so the page list
        ' lines up with the data.
        Datos = CargaReporte(ConexionBd, CB_Pagina.SelectedItem, "1000", 1, FechaInicio.EditValue, FechaFin.EditValue, Origen)

        GridControl1.DataSource = Datos
        GridControl1.Refresh()
    End Sub

    Private Sub Paginado(ByVal Datos As DataTable)

        Dim NumeroR As String
        Dim NumeroP As Integer
        Dim i = 1

        ' Counts come from the first row of the summary table. NumeroP is converted implicitly
        ' from the text of Paginas. For Paginas 3, for example, the combo gets the items 1, 2 and
        ' 3.
        NumeroR = Datos.Rows(0).Item("Filas").ToString
        NumeroP = Datos.Rows(0).Item("Paginas").ToString
        Try

            LbL_registros.Text = NumeroR
            CB_Pagina.Items.Clear()

            While i <= NumeroP

                CB_Pagina.Items.Add(i)
                i = i + 1

            End While

            ' Closing the gate before selecting page 1 keeps the handler from reloading page 1,
            ' which every caller loads itself right after.
            EventoCombo = False
            CB_Pagina.SelectedItem = 1
            EventoCombo = True

        Catch ex As Exception
            Throw New Exception(String.Format("Button1_Click: {0}", ex.Message))
        End Try
    End Sub
    ''' <summary>
    ''' Count picks what comes back: callers pass 0 for the one-row summary with Filas and Paginas,
    ''' and 1 for the rows of the requested page. Page number and size are passed as strings. With
    ''' no As clause the result is typed Object. Failures are rethrown with the inner message and
    ''' stack trace joined into one message.
    ''' </summary>
    Public Shared Function CargaReporte(ByVal DatosBd As String, ByVal Numero_pagina As String, ByVal TamañoPagina As String, ByVal Count As Integer, ByVal Fecha_inicial As DateTime, ByVal fecha_final As DateTime, ByVal origen As String)


        Dim m_CLSgMaestra As New CLS_gMaestraBAL
        Try

            Dim Datos As New DataTable

            Datos = m_CLSgMaestra.Comprobantes_Sat_Paginado(Numero_pagina, TamañoPagina, Count, Fecha_inicial, fecha_final, origen)
            Return Datos

        Catch ex As Exception
            Throw New Exception(String.Format("{0}: {1}{2}", ex.Message, vbCrLf, ex.StackTrace))

        End Try

    End Function

    Public Sub ExportToExcel(ByVal FinalFileName As String, ByVal DateInicial As DateTime, _
                             ByVal DateFinal As DateTime, ByVal _Origen As String,
                             ByVal _Sellos As String)

        Try
            ' count is the number of sheets already filled, and so also the index of the next one.
            ' countworkboo counts the rows in the current chunk of a large day. countSheeet is the
            ' 1-based position of the current row within that day. countPart numbers the parts and
            ' is not reset between days.
            Dim count As Integer = 0
            Dim countworkboo As Integer = 0
            Dim countSheeet As Integer = 1
            Dim countPart As Integer = 1

            Dim Reporte_Comprobantes As New CLS_gMaestraBAL
            Dim oWorkB As IWorkbook = Factory.GetWorkbook()
            CallBack.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "SHOWLOADING"})

            Dim Day_procc As DateTime = DateInicial
            ' One query runs per calendar day from DateInicial to DateFinal inclusive. Days with
            ' no rows add no sheet.
            While Day_procc <= DateFinal

                CallBack.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "PROGRESS",
                                                                          .StrValue = (Day_procc.Date.Day) & "-" & (Day_procc.ToString("MMMM") & "-" & (Day_procc.Date.Year))})

                Dim GenerateDataTable As DataTable = Reporte_Comprobantes.GetComprobantesSAT(Day_procc, _Origen, _Sellos)
                If GenerateDataTable.Rows.Count > 0 Then


                    ' Days above this size are split into several sheets. 50000 keeps each sheet
                    ' under the 65,536-row limit of the Excel8 (.xls) format used by SaveAs for .xls files.
                    Dim RegsMax As Integer = 50000
                    If GenerateDataTable.Rows.Count > RegsMax Then

                        Dim dtRegs As DataTable = GenerateDataTable.Clone()
                        countSheeet = 1
                        For Each row As DataRow In GenerateDataTable.AsEnumerable.ToList
                            dtRegs.ImportRow(row)
                            countworkboo = countworkboo + 1
                            ' A chunk is flushed when it reaches RegsMax or when the current row
                            ' is the day's last. For example, 120000 rows flush at rows 50000 and
                            ' 100000, and then at row 120000 with the remaining 20000 rows, giving
                            ' three sheets.
                            If countworkboo = RegsMax Or countSheeet = GenerateDataTable.Rows.Count Then
                                ' The first sheet written reuses the workbook's existing sheet at
                                ' index 0. Every later sheet is added before it is indexed by
                                ' count.
                                If count <> 0 Then
                                    oWorkB.Worksheets.Add()
                                End If

                                Dim oSheet As IWorksheet = oWorkB.Worksheets(count)
                                Dim startCell As IRange = oSheet.Cells("A1")
                                ' AllAsText writes every value as text rather than converting
                                ' numbers or dates.
                                startCell.CopyFromDataTable(dtRegs, SpreadsheetGear.Data.SetDataFlags.AllAsText)
                                oSheet.UsedRange.Columns.AutoFit()
                                oSheet.Name = String.Format("{0}-{1}-{2}_Parte{3}", Day_procc.Date.Day, Day_procc.ToString("MMMM"), (Day_procc.Date.Year), countPart)


                                ' The next chunk starts as an empty table with the day's schema.
                                dtRegs = New DataTable
                                dtRegs = GenerateDataTable.Clone()


                                countworkboo = 0
                                countPart = countPart + 1
                                count = count + 1
                            End If

                            countSheeet = countSheeet + 1
                        Next

                    Else
                        If count <> 0 Then
                            oWorkB.Worksheets.Add()
                        End If

                        Dim oSheet As IWorksheet = oWorkB.Worksheets(count)
                        Dim startCell As IRange = oSheet.Cells("A1")
                        startCell.CopyFromDataTable(GenerateDataTable, SpreadsheetGear.Data.SetDataFlags.AllAsText)
                        oSheet.UsedRange.Columns.AutoFit()
                        oSheet.Name = String.Format("{0}-{1}-{2}", Day_procc.Date.Day, Day_procc.ToString("MMMM"), (Day_procc.Date.Year))
                        count = count + 1
                    End If

                End If

                Day_procc = Day_procc.AddDays(1)
            End While

            CallBack.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "FINISHED"})

            ' FinalFileName is cleared, so ShowFileExport in the Finally finds no file to offer.
            If count = 0 Then
                MessageBox.Show("No se encontró información en el periodo seleccionado.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                FinalFileName = ""
            Else
                ' A .xlsx extension, in any letter case, saves as Open XML. Any other extension
                ' saves in the Excel8 .xls format.
                oWorkB.SaveAs(FinalFileName, If(Path.GetExtension(FinalFileName).Equals(".xlsx", StringComparison.OrdinalIgnoreCase), SpreadsheetGear.FileFormat.OpenXMLWorkbook, SpreadsheetGear.FileFormat.Excel8))
                oWorkB.Close()
            End If


        Catch ex As Exception
            CallBack.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "ERROR",
                                                                      .StrValue = String.Format("ExportToExcel: {0}", ex.Message)})
        Finally

            ' This runs after success, an empty range or an error. The prompt to open the file
            ' appears only if a file exists at the path.
            CallBack.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "HIDESPLASH"})
            ShowFileExport(FinalFileName)

        End Try

    End Sub
    Private Sub ExportExcelBarButtonItem_ItemClick(ByVal sender As Object, ByVal e As ItemClickEventArgs) Handles ExportExcelBarButtonItem.ItemClick

        Dim ExportFileName = CreateNameAndSelectPathFile()
        If String.IsNullOrEmpty(ExportFileName) Then Exit Sub
        ' Dates and filters are copied into locals on the UI thread, so the background thread
        ' works from fixed values instead of reading the editors.
        Dim StartDate As DateTime = FechaInicio.EditValue
        Dim EndDate As DateTime = FechaFin.EditValue
        Dim Origin As String = Origen
        Dim Seals As String = Sellos
        CallBack.RunMethod(New Thread(Sub() Me.ExportToExcel(ExportFileName, StartDate, EndDate, Origin, Seals)))

    End Sub


    ''' <summary>
    ''' Returns an empty string on cancel, which the caller treats as an abort. The .xls filter is
    ''' the default, and the chosen extension later decides the save format.
    ''' </summary>
    Private Function CreateNameAndSelectPathFile()
        Dim SaveFileDialog As New SaveFileDialog With
            {
            .Filter = "Documentos de Excel 97(*.xls)|*.xls|Documentos de Excel(*.xlsx)|*.xlsx",
            .FilterIndex = 1,
            .RestoreDirectory = True,
            .Title = "Ingrese el nombre del archivo"
            }

        If SaveFileDialog.ShowDialog() <> DialogResult.OK Then Return ""
        Return SaveFileDialog.FileName
    End Function
    ''' <summary>
    ''' Asks before opening the file, and shows any error from opening it rather than throwing.
    ''' </summary>
    Public Sub ShowFileExport(ByVal FinalFileName)
        If File.Exists(FinalFileName) Then
            If MessageBox.Show(String.Format("Información exportada, ¿Desea abrir el archivo Excel?" & vbCrLf), "Seleccione una opción", MessageBoxButtons.YesNo) = DialogResult.Yes Then
                Try
                    LORVAVEX.EVRERA.BusinessLayer.CLS_Excel.OpenExcelFile(FinalFileName)
                Catch ex As Exception
                    MessageBox.Show(ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End Try

            End If
        End If
    End Sub

#End Region

End Class
