' Shows a pivot grid of grouped totals next to a chart, with controls for the chart type, point
' labels and the grid's chart-data options. A caller passes a DataTable to LoadPivotGridData. When
' the focused cell changes, the source rows behind that cell are drilled down. Their distinct
' AgrupacionId values go into AgrupacionIdList, and FocuserRowChanged tells listeners to read that
' list. Setting IsResumenAnual to False locks the grid into a fixed, fully expanded layout and
' disposes the chart panel.
Imports System.ComponentModel
Imports DevExpress.Data.PivotGrid
Imports DevExpress.XtraPivotGrid
Imports LORVAVEX.MINETRA.WinForms
Public Class CTRL_GeneralAgrupaciones
    ''' <summary>
    ''' Raised only after AgrupacionIdList has been rebuilt from a focused cell with at least one
    ''' drill-down row, so handlers can read the list directly.
    ''' </summary>
    Public Event FocuserRowChanged(sender As Object, e As System.EventArgs)
    Private m_gMaestraList As List(Of Facturak.Entity.CLS_gMaestraInfo)
    Public m_anio As Integer = 0
    Public m_Mes As String = ""
    Private LastUUID As String = ""
    Private m_IsResumenanual As Boolean
    ''' <summary>
    ''' Setting False calls HideResumenAnual on every assignment, while setting True only stores the
    ''' flag and does not undo an earlier hide.
    ''' </summary>
    Public Property IsResumenAnual As Boolean
        Get
            Return m_IsResumenanual
        End Get
        Set(value As Boolean)
            m_IsResumenanual = value
            If Not value Then
                HideResumenAnual()
            End If
        End Set
    End Property
    Private m_AgrupacionIdList As List(Of Integer)
    ''' <summary>
    ''' Replaced with a new list on each focus change that yields rows, so a reference taken earlier
    ''' keeps the older ids.
    ''' </summary>
    Public Property AgrupacionIdList As List(Of Integer)
        Get
            Return m_AgrupacionIdList
        End Get
        Set(value As List(Of Integer))
            m_AgrupacionIdList = value
        End Set
    End Property
    Public Property IsCancelledVisible As Boolean
    Public Sub New()
        ' This call is required by the designer. 
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call. 
        LoadComboInformation()
        ' Wired in code instead of with Handles, after the combo items are loaded.
        AddHandler comboChartType.SelectedIndexChanged, AddressOf comboBoxEdit2_SelectedIndexChanged
    End Sub
    Private Sub checkEdit1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles checkShowPointLabels.CheckedChanged
        Try
            ' Labels and crosshair are kept opposite, so turning labels on turns the crosshair off
            ' and the two overlays never show together.
            chartControl1.SeriesTemplate.LabelsVisibility = If(checkShowPointLabels.Checked, DevExpress.Utils.DefaultBoolean.[True], DevExpress.Utils.DefaultBoolean.[False])
            chartControl1.CrosshairEnabled = If(checkShowPointLabels.Checked, DevExpress.Utils.DefaultBoolean.[False], DevExpress.Utils.DefaultBoolean.[True])
        Catch ex As Exception
            MessageBox.Show(ex.Message & vbCrLf & ex.StackTrace, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try

    End Sub
    Private Sub ceChartDataVertical_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ceChartDataVertical.CheckedChanged
        ' When checked, the chart takes its series from grid columns instead of rows.
        PivotGridControl1.OptionsChartDataSource.ProvideDataByColumns = ceChartDataVertical.Checked
    End Sub
    Private Sub ceSelectionOnly_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ceSelectionOnly.CheckedChanged
        ' When checked, only the selected grid cells supply chart data.
        PivotGridControl1.OptionsChartDataSource.SelectionOnly = ceSelectionOnly.Checked
    End Sub

    Private Sub PivotGridControl1_CustomDrawCell(sender As Object, e As PivotCustomDrawCellEventArgs) Handles PivotGridControl1.CustomDrawCell
        Try
            ' Only cells of the data field captioned "Total" are recoloured; a total of -150, for
            ' example, draws in red, while zero and positive values keep the default colour.
            If Not e Is Nothing AndAlso e.DataField.Caption = "Total" Then
                If e.Value < 0 Then
                    e.Appearance.ForeColor = Color.Red
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message & vbCrLf & ex.StackTrace, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub
    Private Sub PivotGridControl1_CustomCellDisplayText(sender As Object, e As PivotCellDisplayTextEventArgs) Handles PivotGridControl1.CustomCellDisplayText
        Try
            If e.DataField.Caption = "Total" Then

                Dim CultureInfo = Globalization.CultureInfo.CreateSpecificCulture("en-US")
                Dim NumData = CType(CultureInfo.NumberFormat.Clone, Globalization.NumberFormatInfo)
                NumData.CurrencyNegativePattern = 14
                ' FormatCurrency uses the current culture's currency format with two decimals, no
                ' parentheses and no leading zero, so -0.5 shows a minus sign with no digit before
                ' the decimal point.
                e.DisplayText = FormatCurrency(e.Value, 2, TriState.False, TriState.False, TriState.UseDefault)

            End If
            If e.DataField.Caption = "Registros" Then
                ' The "0" format rounds to a whole number, so 12.6 displays as "13".
                e.DisplayText = String.Format("{0:0}", e.Value)
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message & vbCrLf & ex.StackTrace, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub
    Private Sub PivotGridControl1_FocusedCellChanged(sender As Object, e As EventArgs) Handles PivotGridControl1.FocusedCellChanged
        Try
            Dim columns As DevExpress.XtraPivotGrid.PivotGridCells = Me.PivotGridControl1.Cells
            Dim focusedCell As PivotCellEventArgs = columns.GetFocusedCellInfo
            ' The drill-down source holds the underlying rows that were aggregated into the
            ' focused cell.
            Dim dt = ConvertPivotDrillDownDataSourceToDataTable(focusedCell.CreateDrillDownDataSource)

            If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                Dim view As DataView = New DataView( _
                    dt)
                ' Keeps one row per distinct AgrupacionId; a source without that column makes
                ' ToTable throw, and the catch below reports the error in a message box.
                dt = view.ToTable(True, "AgrupacionId")
                ' Null ids are skipped. If the drill-down had no rows, the previous list is kept
                ' and no event is raised.
                m_AgrupacionIdList = New List(Of Integer)
                For Each cr As DataRow In dt.Rows
                    If Not IsDBNull(cr(0)) Then
                        m_AgrupacionIdList.Add(CInt(cr(0)))
                    End If
                Next
                RaiseEvent FocuserRowChanged(sender, e)
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message & vbCrLf & ex.StackTrace, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub
    Public Sub LoadPivotGridData(ByVal DataSource As DataTable)
        Try
            Me.PivotGridControl1.DataSource = DataSource
            Me.PivotGridControl1.RefreshData()

            Me.chartControl1.RefreshData()
        Catch ex As Exception
            ' Wraps the failure with the method name and LastUUID and rethrows, so the caller must
            ' handle it.
            Throw New Exception(String.Format("LoadPivotGridData: {0}{1}Ultimo UUID{2}", ex.Message, vbCrLf, LastUUID))
        Finally
            ' Clears the parent form's message whether the load succeeded or not.
            SetProgramMessageToFront("")
        End Try
    End Sub
    ''' <summary>
    ''' Builds an empty table with the columns the grid expects. Total, Registros, Iva and Subtotal
    ''' are Double and AgrupacionId is Integer; the rest take DataColumn's default String type.
    ''' </summary>
    Private Function GetdtStructure() As DataTable
        Dim dt = New DataTable
        Dim c As DataColumn

        For Each column In {"Mes", "Origen", "TipoComprobante", "Total", "Registros", "Agrupacion", "Iva", "Subtotal", "AgrupacionId"}
            If column = "Total" Then
                c = New DataColumn(column, GetType(Double))
            ElseIf column = "Registros" Then
                c = New DataColumn(column, GetType(Double))
            ElseIf column = "Iva" Then
                c = New DataColumn(column, GetType(Double))
            ElseIf column = "Subtotal" Then
                c = New DataColumn(column, GetType(Double))
            ElseIf column = "AgrupacionId" Then
                c = New DataColumn(column, GetType(Integer))
            Else
                c = New DataColumn(column)
            End If
            dt.Columns.Add(c)
        Next
        Return dt
    End Function
    ''' <summary>
    ''' Prefixes a two-digit month number so text sorting follows calendar order: "marzo" becomes
    ''' "03-marzo", keeping the input's casing. Empty or unrecognised names return Nothing.
    ''' </summary>
    Private Function getMontName(Mes As String) As String
        If Not String.IsNullOrEmpty(Mes) Then
            Select Case Mes.ToUpper
                Case "ENERO" : Return String.Format("01-{0}", Mes)
                Case "FEBRERO" : Return String.Format("02-{0}", Mes)
                Case "MARZO" : Return String.Format("03-{0}", Mes)
                Case "ABRIL" : Return String.Format("04-{0}", Mes)
                Case "MAYO" : Return String.Format("05-{0}", Mes)
                Case "JUNIO" : Return String.Format("06-{0}", Mes)
                Case "JULIO" : Return String.Format("07-{0}", Mes)
                Case "AGOSTO" : Return String.Format("08-{0}", Mes)
                Case "SEPTIEMBRE" : Return String.Format("09-{0}", Mes)
                Case "OCTUBRE" : Return String.Format("10-{0}", Mes)
                Case "NOVIEMBRE" : Return String.Format("11-{0}", Mes)
                Case "DICIEMBRE" : Return String.Format("12-{0}", Mes)
            End Select
        End If
        Return Nothing
    End Function
    ''' <summary>
    ''' Matches Spanish month names case-insensitively to 1–12 and returns 0 for empty or
    ''' unrecognised names.
    ''' </summary>
    Private Function GetMonthNumber(NombreMes As String) As Integer
        If Not String.IsNullOrEmpty(NombreMes) Then
            Select Case NombreMes.ToUpper
                Case "ENERO" : Return 1
                Case "FEBRERO" : Return 2
                Case "MARZO" : Return 3
                Case "ABRIL" : Return 4
                Case "MAYO" : Return 5
                Case "JUNIO" : Return 6
                Case "JULIO" : Return 7
                Case "AGOSTO" : Return 8
                Case "SEPTIEMBRE" : Return 9
                Case "OCTUBRE" : Return 10
                Case "NOVIEMBRE" : Return 11
                Case "DICIEMBRE" : Return 12
            End Select
        End If
        Return 0
    End Function
    Public Sub ShowGraph()
        ' Toggles the graph panel: if it is collapsed it is expanded and shown, otherwise it is
        ' collapsed and hidden.
        If Me.SplitContainerControl1.IsPanelCollapsed Then
            Me.SplitContainerControl1.Collapsed = False
            Me.Panel1.Visible = True
        Else
            Me.SplitContainerControl1.Collapsed = True
            Me.Panel1.Visible = False
        End If
    End Sub
    ''' <summary>
    ''' Copies drill-down rows into a DataTable whose columns mirror the source's item properties. A
    ''' Nothing source yields an empty table with no columns or rows.
    ''' </summary>
    Protected Function ConvertPivotDrillDownDataSourceToDataTable(ByVal source As PivotDrillDownDataSource) As DataTable
        Dim result = New DataTable()
        Dim typedList = CType(source, ITypedList)
        If typedList Is Nothing Then
            Return result
        End If
        For Each pd As PropertyDescriptor In typedList.GetItemProperties(Nothing)
            result.Columns.Add(pd.Name, pd.PropertyType)
        Next

        ' Values are read in the same order the columns were added, so each array lines up with
        ' the table's columns.
        For i As Integer = 0 To source.RowCount - 1
            Dim values = New List(Of Object)
            For Each col As DataColumn In result.Columns
                values.Add(source.GetValue(i, col.ColumnName))
            Next
            result.Rows.Add(values.ToArray())
        Next
        Return result
    End Function
    ''' <summary>
    ''' Applies the summary layout: it hides the month, Iva and Subtotal fields, blocks
    ''' customisation, drag and filtering, and allows only single selection.
    ''' </summary>
    Private Sub HideResumenAnual()
        MesPivotGridField.Visible = False
        IvaPivotGridField.Visible = False
        SubtotalPivotGridField.Visible = False
        PivotGridControl1.OptionsCustomization.AllowCustomizationForm = False
        PivotGridControl1.OptionsCustomization.AllowEdit = False
        PivotGridControl1.OptionsCustomization.AllowDrag = False
        PivotGridControl1.OptionsCustomization.AllowDragInCustomizationForm = False
        PivotGridControl1.OptionsCustomization.AllowFilter = False
        PivotGridControl1.OptionsSelection.MultiSelect = False
        PivotGridControl1.ExpandAll()
        ' The chart's panel is disposed rather than hidden, and the split container then fills the
        ' control.
        SplitContainerControl1.Panel2.Dispose()
        SplitContainerControl1.Dock = DockStyle.Fill
        PivotGridControl1.OptionsChartDataSource.SelectionOnly = False
        PivotGridControl1.OptionsSelection.MaxHeight = 1
    End Sub
    ''' <summary>
    ''' Lets callers re-run the focused-cell logic, for example after loading data;
    ''' FocuserRowChanged then reports this control as the sender.
    ''' </summary>
    Public Sub FocusedCellChanged()
        PivotGridControl1_FocusedCellChanged(Me, New EventArgs)
    End Sub
    ''' <summary>
    ''' The chart's view types, offered in the combo (the designer starts it on Line).
    ''' </summary>
    Private Sub LoadComboInformation()
        comboChartType.Properties.Items.AddRange([Enum].GetNames(GetType(DevExpress.XtraCharts.ViewType)))
    End Sub
    Private Sub comboBoxEdit2_SelectedIndexChanged(sender As Object, e As EventArgs)
        ' Enum.Parse needs the exact ViewType name, which holds for combo items because they come
        ' from Enum.GetNames.
        chartControl1.SeriesTemplate.ChangeView(CType([Enum].Parse(GetType(DevExpress.XtraCharts.ViewType), comboChartType.Text), DevExpress.XtraCharts.ViewType))
    End Sub
    Private Sub SetProgramMessageToFront(Message As String)
        Try
            ' Only a parent of type eBookGeneralRibbonForm receives the message. DoEvents lets the
            ' form repaint the text before returning, and any error is swallowed.
            Dim f As eBookGeneralRibbonForm = TryCast(Me.ParentForm, eBookGeneralRibbonForm)
            If (f IsNot Nothing) Then
                f.SetProgramMessage(Message)
                Application.DoEvents()
            End If
        Catch

        End Try
    End Sub
End Class
