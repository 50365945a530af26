' Lets the user pick a year and month, loads that period's vouchers for three origins from the
' business layer, keeps only those without a generated poliza, and shows them in a grid with
' check-mark selection. LoadLada normalizes the signs of the amounts before binding. The grid is
' bound to m_gMaestraList itself, so the toolbar button sees the same objects. That button groups
' them by AgrupacionId and runs a configured eBook process per group. Then it flags the matching
' grid rows. The bStart and bEnableEvents flags keep handlers from running while another one is
' busy.
Imports DevExpress.XtraEditors
Imports DevExpress.Utils
Imports DevExpress.XtraGrid.Views
Imports LORVAVEX.MINETRA

Namespace Forms
Public Class UnpostedVouchersForm
    ''' <summary>
    ''' Search results after filtering to vouchers with PolizaGenerada = False; shared by LoadLada
    ''' and the posting button.
    ''' </summary>
    Private m_gMaestraList As List(Of Facturak.Entity.CLS_gMaestraInfo)
    Friend WithEvents TempGridCheckMarksSelection As MINETRA.WinForms.Common.GridCheckMarksSelection

    Private Sub UnpostedVouchersForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            FormNameBarStaticItem.Caption = Me.Name
            AnioSpinEdit.EditValue = Now.Year
            ' The month combo is zero-based, so March (3) selects index 2.
            MonthComboBoxEdit.SelectedIndex = Now.Month - 1
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

    Private Sub UnpostedVouchersForm_Activated(sender As Object, e As EventArgs) Handles Me.Activated
        ' Search's Finally sets bStart back to True, so the next activation builds a fresh
        ' check-mark selection helper for ImportGrid1View.
        If bStart Then
            bStart = False

            If bEnableEvents Then
                bEnableEvents = False

                Try


                    Try
                        ' LoadLada calls ClearSelection on this helper, so it must exist before
                        ' results are loaded.
                        TempGridCheckMarksSelection = New MINETRA.WinForms.Common.GridCheckMarksSelection(ImportGrid1View)
                    Catch ex As Exception
                        MessageBox.Show(ex.Message)
                    End Try


                Finally
                    bStart = False
                    bEnableEvents = True
                End Try
            End If
        End If
    End Sub

    Private Sub ImportGrid1View_CustomColumnDisplayText(sender As Object, e As DevExpress.XtraGrid.Views.Base.CustomColumnDisplayTextEventArgs) Handles ImportGrid1View.CustomColumnDisplayText
        Dim usCulture = System.Globalization.CultureInfo.CreateSpecificCulture("en-US")
        Dim numberFormat = CType(usCulture.NumberFormat.Clone, System.Globalization.NumberFormatInfo)
        ' Pattern 14 writes negatives in parentheses, so -1234.5 shows as ($1,234.50).
        numberFormat.CurrencyNegativePattern = 14
        Dim sReturn = String.Format(numberFormat, "{0:C2}", e.Value)

        ' The text is built for every column but replaces the display text only for the three
        ' amount columns.
        If e.Column.FieldName = "Total" Or e.Column.FieldName = "Subtotal" Or e.Column.FieldName = "Iva" Then
            e.DisplayText = sReturn
        End If
    End Sub

    Private Sub SearchSimpleButton_Click(sender As Object, e As EventArgs) Handles SearchSimpleButton.Click
        If bEnableEvents Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor


            Try
                ' Validation failures are thrown so the Catch shows them as a message; 2010 itself
                ' is rejected.
                If AnioSpinEdit.EditValue < 2011 Then Throw New Exception("Debe establecer un año superior al 2010")
                If String.IsNullOrEmpty(MonthComboBoxEdit.SelectedItem) Then Throw New Exception("Debe establecer un mes")
                SetProgramMessage("Buscando comprobantes...")
                Dim gMaestraBAL = New Core.BusinessLayer.CLS_gMaestraBAL
                ' The month is passed as the combo's item text, not its index, and the origins as
                ' a quoted comma-separated list.
                m_gMaestraList = gMaestraBAL.GetEntityObjectsbyMesAño(MonthComboBoxEdit.SelectedItem, AnioSpinEdit.EditValue, False, "'Clientes','Proveedores','Recibos de Nómina'")

                If m_gMaestraList IsNot Nothing AndAlso m_gMaestraList.Count > 0 Then
                    SetProgramMessage("No contabilizados...")
                    m_gMaestraList = m_gMaestraList.FindAll(Function(T) T.PolizaGenerada = False)
                End If

                ' Runs even when nothing was found, so an empty or null result clears the grid.
                LoadLada()
            Catch ex As Exception
                MessageBox.Show(ex.Message, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Finally
                bStart = True
                bEnableEvents = True
                Me.Cursor = Cursors.Default
                SetProgramMessage("")
            End Try
        End If
    End Sub

    Private Sub BarButtonItem1_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles BarButtonItem1.ItemClick
        'Evento para contabilizar
        Try
            ' Same year and month checks as the search, but a failed check here silently does
            ' nothing.
            If AnioSpinEdit.EditValue > 2010 AndAlso Not String.IsNullOrEmpty(MonthComboBoxEdit.SelectedItem) Then
                If m_gMaestraList IsNot Nothing AndAlso m_gMaestraList.Count > 0 Then
                    ' Declared as Object, so the loop reads item.Key through late binding.
                    Dim gMaestraGrouped As Object = m_gMaestraList.GroupBy(Function(t) t.AgrupacionId).ToList()

                    For Each item In gMaestraGrouped
                        Dim IdConfiguracion As Integer = item.Key

                        ' Groups whose AgrupacionId is zero or negative are skipped.
                        If IdConfiguracion > 0 Then
                            Dim buttonBAL As New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_Button
                            ' Only the first matching button is executed.
                            Dim buttonList = buttonBAL.FindBy(New CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_ButtonInfo With {.ProgramName = "Guardata", .ProgramSectionName = "Reportes", .IdConfiguracion = IdConfiguracion})

                            If buttonList IsNot Nothing AndAlso buttonList.Count > 0 Then
                                Dim parameters As Hashtable = New Hashtable()
                                parameters.Add("REPORTE.FILTER_RESP01", IdConfiguracion)
                                parameters.Add("REPORTE.FILTER_RESP02", AnioSpinEdit.EditValue)
                                ' The report expects a 1-based month: index 2 becomes 3.
                                parameters.Add("REPORTE.FILTER_RESP03", MonthComboBoxEdit.SelectedIndex + 1)
                                Dim ebookProcess As New WinForms.eBook.CLS_Process()
                                ebookProcess.ExecuteProcess(buttonList(0), parameters)

                                ' The grid's data source is m_gMaestraList, so these flags land on
                                ' the same objects the grouping came from.
                                For Each Item2 In TryCast(ImportGrid2Control1.DataSource, List(Of Facturak.Entity.CLS_gMaestraInfo)).FindAll(Function(t) t.AgrupacionId = IdConfiguracion)
                                    Item2.CanceladoContabilizado = True
                                Next

                                ' Lets the UI repaint between groups, since each process runs on
                                ' the UI thread.
                                Application.DoEvents()
                            End If
                        End If
                    Next
                End If

            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

    Private Sub LoadLada()
        If m_gMaestraList IsNot Nothing AndAlso m_gMaestraList.Count > 0 Then
            Me.Cursor = Cursors.WaitCursor
            ' Previous check marks refer to rows about to be replaced.
            TempGridCheckMarksSelection.ClearSelection()
            Dim ItemList As New List(Of Facturak.Entity.CLS_gMaestraInfo)

            Dim grupoComprobante As String = String.Empty
            Dim agrupacionesBAL = New CLS_AgrupacionesBAL
            Dim agrupacionesList = agrupacionesBAL.GetEntityObjects()
            ' Binds the grouping lookup so the AgrupacionId cell shows the grouping's Nombre and
            ' stores its Id.
            AgrupacionRepositoryItemLookUpEdit.DataSource = agrupacionesList
            AgrupacionRepositoryItemLookUpEdit.DisplayMember = "Nombre"
            AgrupacionRepositoryItemLookUpEdit.ValueMember = "Id"

            If m_gMaestraList IsNot Nothing AndAlso m_gMaestraList.Count > 0 Then
                For Each item2 In m_gMaestraList
                    SetProgramMessage("Normalizando " & item2.uuid & "")

                    ' Only client "ingreso" vouchers keep their sign. Every other voucher gets
                    ' negative amounts: a Total of 500 becomes -500, and -500 stays -500.
                    If (String.Compare(item2.Origen, "Clientes") = 0 AndAlso item2.TipoComprobante = "ingreso") Then
                        item2.Total = item2.Total
                    Else
                        item2.Total = IIf(item2.Total < 0, item2.Total, item2.Total * -1)
                        item2.Subtotal = IIf(item2.Subtotal < 0, item2.Subtotal, item2.Subtotal * -1)
                        item2.Iva = IIf(item2.Iva < 0, item2.Iva, item2.Iva * -1)
                    End If

                    ' Cancelled vouchers are marked invalid but stay in the list.
                    If item2.Cancelado Then
                        item2.IsValid = False
                    End If

                    ItemList.Add(item2)
                    grupoComprobante = item2.Origen
                    Application.DoEvents()
                Next

                ' Binds the normalized list itself, so later changes to its items show in the
                ' grid.
                ImportGrid2Control1.DataSource = m_gMaestraList
                ImportGrid1View.ExpandAllGroups()
            End If


        Else
            ImportGrid2Control1.DataSource = Nothing
        End If
    End Sub
End Class
End Namespace
