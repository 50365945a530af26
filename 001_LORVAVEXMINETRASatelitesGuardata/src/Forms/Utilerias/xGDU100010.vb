' Loads product rows for a chosen year, month and origin into a grid, then saves product taxes for
' that table on a background thread. The load and the background run both report through the one
' Callback object, whose general event lands in CallBack_GralCallBack. That handler switches on a
' step string to show or hide the splash, mark rows as processed, move the progress bar, and give
' the UI back on finish or error. Load must run first, because it creates the callback and the
' splash that every later handler uses. A timer shows the elapsed time while a run is active.
Imports System.Threading
Imports DevExpress.Data
Imports DevExpress.Utils
Imports DevExpress.XtraBars
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraGrid.Columns
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer
Imports LORVAVEX.MINETRA.WinForms.eBook
Imports LORVAVEX.EVRERA.BackgroundTask
Imports LORVAVEX.EVRERA.Controls

Namespace Forms.Utilerias
Public Class xGDU100010
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

    ''' <summary>
    ''' Shared by LoadDataSource and the business object built in ProcessBarButtonItem_ItemClick, so
    ''' the events from both reach the same handler.
    ''' </summary>
    Dim Callback As CLS_BackgroundCallBack

    ''' <summary>
    ''' Progress-style splash that only the callback handler shows, hides and updates.
    ''' </summary>
    Dim LoadingSplash As CTRL_LoadingSplash

    Private Sub xGDU100010_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            ' The callback and the splash are created before the handler is attached. If this
            ' block throws, later handlers find Callback as Nothing.
            Callback = New CLS_BackgroundCallBack
            LoadingSplash = New CTRL_LoadingSplash(Me, CTRL_LoadingSplash.eLoadingType.eProgress, HorzAlignment.Default)
            FormNameBarStaticItem.Caption = Me.Name

            AddHandler Callback.GralCallBack, AddressOf CallBack_GralCallBack
        Catch ex As Exception
            MessageBox.Show(String.Format("xGDU100010_Load: {0}", ex.Message), "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub LoadDatasSimpleButton_Click(sender As Object, e As EventArgs) Handles LoadDatasSimpleButton.Click
        If bEnableEvents Then
            Try
                Cursor = Cursors.WaitCursor
                ' LoadDataSource catches its own errors and reports them as callback steps, so
                ' this Catch sees only errors raised outside that path.
                LoadDataSource()
            Catch ex As Exception
                MessageBox.Show(String.Format("LoadDatasSimpleButton_Click: {0}", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Finally
                Cursor = Cursors.Default
                SetProgramMessage(String.Empty)
            End Try
        End If
    End Sub

    Private Sub ProcessBarButtonItem_ItemClick(sender As Object, e As ItemClickEventArgs) Handles ProcessBarButtonItem.ItemClick
        If bEnableEvents Then
            Try
                ' Ribbon and layout stay disabled until the handler receives FINISHED or ERROR;
                ' nothing else enables them again.
                RibbonControl.Enabled = False
                LayoutControl1.Enabled = False
                TimerTextEdit.Text = String.Empty
                SecondCounter = 0
                MinuteCounter = 0
                HourCounter = 0
                ' The timer starts before the worker thread and is stopped only in the FINISHED
                ' and ERROR cases.
                ProgressTimer.Start()
                ' TryCast gives Nothing if the grid is not bound to a DataTable (for example,
                ' before any load), and that value is passed on as it is.
                Dim _TblDetalle As DataTable = TryCast(ProductsGridControl.DataSource, DataTable)
                ' The business object gets the form's Callback, so its UPDATEROW, PROGRESS,
                ' MESSAGE and FINISHED steps come back to this form.
                Dim _BAL As New CLS_ImpuestoProducto_BAL With {.CallBack = Callback}
                Callback.RunMethod(New Thread(Sub() _BAL.GuardaImpuestosDeLosProductos(_TblDetalle)))
            Catch ex As Exception
                MessageBox.Show(ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End Try
        End If
    End Sub

    Private Sub YearButtonEdit_ButtonClick(sender As Object, e As ButtonPressedEventArgs) Handles YearButtonEdit.ButtonClick
        Try
            If bEnableEvents Then
                ' Clearing the flag while the lookup is open stops nested events from starting a
                ' second lookup; Finally restores it even if the lookup throws.
                bEnableEvents = False
                Try
                    ' The sender, which is the button editor itself, is passed as the control that
                    ' receives the lookup result.
                    CargaAyuda(sender, "AYUDA-Anios-")
                Catch ex As Exception
                    MessageBox.Show(ex.Message)
                Finally
                    bEnableEvents = True
                End Try
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format("YearButtonEdit_ButtonClick: {0}", ex.Message), "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub MonthButtonEdit_ButtonClick(sender As Object, e As ButtonPressedEventArgs) Handles MonthButtonEdit.ButtonClick
        Try
            If bEnableEvents Then
                bEnableEvents = False
                Try
                    CargaAyuda(sender, "AYUDA-Meses-")
                Catch ex As Exception
                    MessageBox.Show(ex.Message)
                Finally
                    bEnableEvents = True
                End Try
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format("MonthButtonEdit_ButtonClick: {0}", ex.Message), "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub OriginButtonEdit_ButtonClick(sender As Object, e As ButtonPressedEventArgs) Handles OriginButtonEdit.ButtonClick
        Try
            If bEnableEvents Then
                bEnableEvents = False
                Try
                    CargaAyuda(sender, "AYUDA-OrigenComprobante")
                Catch ex As Exception
                    MessageBox.Show(ex.Message)
                Finally
                    bEnableEvents = True
                End Try
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format("OriginButtonEdit_ButtonClick: {0}", ex.Message), "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Public Sub LoadDataSource()
        Try
            SetProgramMessage("Cargando datos...")
            Callback.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "SHOWLOADING"})
            Dim _BAL As New CLS_ImpuestoProducto_BAL
            ' CInt on an empty or non-numeric year throws. The Catch below then reports it as an
            ' ERROR step.
            Dim _TblProductos As DataTable = _BAL.GetXMLs(CInt(YearButtonEdit.EditValue), CStr(MonthButtonEdit.EditValue), CStr(OriginButtonEdit.EditValue))
            If Not _TblProductos.Columns.Contains("Procesado") Then
                ' The added Boolean column starts as DBNull in every row and is filled later by
                ' UPDATEROW steps.
                _TblProductos.Columns.Add("Procesado", GetType(Boolean))
            End If
            ProductsGridControl.DataSource = _TblProductos
            ProductsGridControl.RefreshDataSource()
            Dim _PCol As GridColumn = ProductsGridView.Columns.ColumnByFieldName("Procesado")
            If _PCol IsNot Nothing Then
                ' Processed is moved to the first column with a Sum summary. NUM_DOC gets a Count
                ' summary, so a load of 250 rows shows "Registros: 250".
                _PCol.VisibleIndex = 0
                _PCol.SummaryItem.FieldName = "Procesado"
                _PCol.SummaryItem.SummaryType = DevExpress.Data.SummaryItemType.Sum
            End If
            Dim _PCol2 As GridColumn = ProductsGridView.Columns.ColumnByFieldName("NUM_DOC")
            If _PCol2 IsNot Nothing Then
                _PCol2.SummaryItem.FieldName = "NUM_DOC"
                _PCol2.SummaryItem.DisplayFormat = "Registros: {0}"
                _PCol2.SummaryItem.SummaryType = DevExpress.Data.SummaryItemType.Count
            End If
        Catch ex As Exception
            ' The handler has no CANCELLED case, so a cancelled load only gets the HIDELOADING in
            ' Finally.
            If Callback.CancellationPending Then
                Callback.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "CANCELLED"})
            Else
                Callback.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "ERROR", .StrValue = $"ProcessData: {ex.Message}", .MssgDet = $"ProcessData: {ex.Message}"})
            End If
        Finally
            ' This always pairs with the SHOWLOADING above, so the splash closes and bEnableEvents
            ' returns to True on both success and failure.
            Callback.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "HIDELOADING"})
        End Try
    End Sub

    Public Sub CargaAyuda(ControlTextBox As Object, HelpName As String)
        Try
            Dim _BAL As New CLS_HELP
            ' An id of zero or less means the name is not registered. A positive id can still fail
            ' to return a definition, which is the second error.
            Dim _HelpPicId As Integer = _BAL.GetHelpId(HelpName)
            If _HelpPicId > 0 Then
                Dim _Hlp As CLS_TabEstInfo = _BAL.GetHelp(_HelpPicId)
                If _Hlp IsNot Nothing Then
                    Dim _PerformHelp As New CLS_PERFORMHELP(ControlTextBox, _Hlp, False, "", 0)
                    _PerformHelp.PerformHelp()
                Else
                    Throw New Exception($"No fue posible encontrar la ayuda [{HelpName}].")
                End If
            Else
                Throw New Exception($"No existe la ayuda [{HelpName}] en el proyecto.")
            End If
        Catch ex As Exception
            ' Every failure is rethrown with this prefix, e.g. "CargaAyuda:No existe la ayuda
            ' [AYUDA-Meses-] en el proyecto."
            Throw New Exception($"CargaAyuda:{ex.Message}")
        End Try
    End Sub

    Private Sub CallBack_GralCallBack(sender As Object, e As CLS_BackgroundResponse)
        Try
            Select Case e.Response.StepCustom
                Case "ERROR"
                    ' ERROR restores the same UI state as FINISHED, but without expanding groups.
                    MessageBox.Show($"El proceso terminó con errores {e.Response.MssgDet}", "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    ProgressTimer.Stop()
                    bEnableEvents = True
                    Cursor = Cursors.Default
                    SetProgramMessage(String.Empty)
                    RibbonControl.Enabled = True
                    LayoutControl1.Enabled = True
                Case "SHOWLOADING"
                    ' SHOWLOADING and HIDELOADING also switch bEnableEvents off and on, which
                    ' blocks the button handlers while the splash is visible.
                    bEnableEvents = False
                    LoadingSplash.SetProgressValue(0)
                    LoadingSplash.Show("Espere un momento", "Procesando...")
                Case "HIDELOADING"
                    LoadingSplash.Hide()
                    bEnableEvents = True
                Case "UPDATEROW"
                    Dim _RowFactura As DataRow = TryCast(e.Response.Obj, DataRow)
                    ' Rows that are not DataRows, or tables without Procesado, are ignored without
                    ' an error.
                    If (_RowFactura IsNot Nothing) AndAlso (_RowFactura.Table.Columns.Contains("Procesado")) Then _RowFactura("Procesado") = e.Response.BoolValue
                Case "PROGRESS"
                    Dim _TblDetalle As DataTable = TryCast(ProductsGridControl.DataSource, DataTable)
                    ' IntValue is the zero-based row index, so index 0 shows "Procesando 1/200".
                    LoadingSplash.SetDescription($"Procesando {e.Response.IntValue + 1}/{_TblDetalle.Rows.Count}")
                    ' Math.Max avoids dividing by zero on an empty table. For index 49 of 200
                    ' rows: 4900 / 200 = 24.5, and Convert.ToInt32 rounds half to even, giving 24.
                    LoadingSplash.SetProgressValue(Convert.ToInt32(Math.Round(100 * Convert.ToDecimal(e.Response.IntValue)) / Math.Max(1, _TblDetalle.Rows.Count)))
                Case "MESSAGE"
                    LoadingSplash.SetDescription(e.Response.StrValue)
                    SetProgramMessage(e.Response.StrValue)
                Case "FINISHED"
                    ' FINISHED is the only step that shows the success message and re-enables the
                    ' ribbon and layout on a normal end.
                    ProductsGridView.ExpandAllGroups()
                    ProgressTimer.Stop()
                    bEnableEvents = True
                    Cursor = Cursors.Default
                    SetProgramMessage(String.Empty)
                    RibbonControl.Enabled = True
                    LayoutControl1.Enabled = True
                    MessageBox.Show("Proceso finalizado correctamente", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End Select
        Catch ex As Exception
            ' Exceptions are rethrown with the handler name, so failures raised from callback
            ' events carry this prefix.
            Throw New Exception($"CallBack_GralCallBack:{ex.Message}")
        End Try
    End Sub

    ''' <summary>
    ''' These counters are set back to zero each time Process is started.
    ''' </summary>
    Dim SecondCounter As Integer = 0
    Dim MinuteCounter As Integer = 0
    Dim HourCounter As Integer = 0

    ''' <summary>
    ''' Each tick adds one second. Seconds roll into minutes at 60 and minutes into hours at 60;
    ''' hours have no limit.
    ''' </summary>
    Private Sub ProgressTimer_Tick(sender As Object, e As EventArgs) Handles ProgressTimer.Tick
        Try
            SecondCounter += 1

            If SecondCounter = 60 Then
                MinuteCounter += 1
                SecondCounter = 0
            End If

            If MinuteCounter = 60 Then
                HourCounter += 1
                MinuteCounter = 0
            End If

            ' "0#" pads each part to two digits, so 3725 ticks show "01:02:05".
            TimerTextEdit.EditValue = $"{HourCounter.ToString("0#")}:{MinuteCounter.ToString("0#")}:{SecondCounter.ToString("0#")}"
        Catch ex As Exception
            Throw New Exception($"ProgressTimer_Tick:{ex.Message}")
        End Try
    End Sub

End Class
End Namespace
