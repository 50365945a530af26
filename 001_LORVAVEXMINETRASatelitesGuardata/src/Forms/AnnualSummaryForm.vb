' Shows a yearly summary in a DevExpress pivot grid, filtered by the record origins the current
' user may see. On load the year editor gets the current year, and LoadUserPermissions builds a
' comma-separated list of quoted origin names in OrigenLabelControl. Pressing the year editor's
' button sends that year and that list to GetResumenAnual and binds the result to the grid.
' Toolbar items print-preview or export the grid, and a custom draw handler paints negative
' amounts red. The origin list must be filled before the year button is used, because the query
' reads the label text directly.
#Region " Importaciones "
Imports LORVAVEX.MINETRA.Satelites.Guardata.Classes
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer
Imports LORVAVEX.EVRERA.Classes
Imports LORVAVEX.MINETRA.WinForms.Common.Classes

#End Region

Namespace Forms
Public Class AnnualSummaryForm
    ''' <summary>
    ''' Holds the permission flags loaded once on form load; indexes 2, 3 and 4 decide which origins
    ''' go into the query list.
    ''' </summary>
    Private GuardataPermissions As CLS_PERMISOS

#Region " Event Handlers "

#Region " Métodos "

    Private Sub ShowBarButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles ShowBarButtonItem.ItemClick
    End Sub

    Private Sub PrintPreviewBarButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles PrintPreviewBarButtonItem.ItemClick
        Me.ResultpivotGridControl.ShowPrintPreview()
    End Sub

    Private Sub Export3ExcelBarButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles Export3ExcelBarButtonItem.ItemClick
        CLS_Excel.ExportAndOpenExcelFile(Me.ResultpivotGridControl)
    End Sub

    Private Sub AnnualSummaryForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
                ' Setting the year does not load data; the grid stays empty until the editor's
                ' button is pressed.
                Me.Año2ButtonEdit.EditValue = Now.Year
                Me.FormNameBarStaticItem.Caption = Name
                Me.LoadUserPermissions()
        Catch ex As Exception
            MessageBox.Show(ex.Message & vbNewLine & ex.StackTrace, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

    Private Sub ShowMonthViewBarButtonItem_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles ShowMonthViewBarButtonItem.ItemClick
        Dim m As New CLS_MenuOption("GAD"), bl As New CLS_gMaestraBAL
        m.PerformOption()
    End Sub

    Private Sub Año2ButtonEdit_ButtonClick(sender As Object, e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs) Handles Año2ButtonEdit.ButtonClick
        Try
            ' DoEvents lets the wait cursor paint before the blocking data call.
            Cursor = Cursors.WaitCursor
            Application.DoEvents()
            ' Llamado al metodo que carga el pivotgrid
            Dim maestraBal As New CLS_gMaestraBAL
            ' For example, year 2023 with Clientes and Proveedores granted sends 2023 and
            ' 'Clientes','Proveedores' to the business layer.
            Me.ResultpivotGridControl.DataSource = maestraBal.GetResumenAnual(CInt(Me.Año2ButtonEdit.EditValue), OrigenLabelControl.Text)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Finally
            ' Finally restores the cursor whether or not the load failed.
            Cursor = Cursors.Default
        End Try
    End Sub

#End Region

    Private Sub ResultPivotGridControl_CustomDrawCell(sender As Object, e As DevExpress.XtraPivotGrid.PivotCustomDrawCellEventArgs) Handles ResultpivotGridControl.CustomDrawCell
        'Convertir valores negativos a rojo
        If e IsNot Nothing AndAlso (String.Compare(e.DataField.Caption, "Total", True) = 0 _
            OrElse String.Compare(e.DataField.Caption, "Iva", True) = 0 _
            OrElse String.Compare(e.DataField.Caption, "SubTotal", True) = 0) Then
            ' Empty pivot cells can carry Nothing or DBNull, which Convert.ToDecimal must not
            ' receive.
            If (e.Value IsNot Nothing) AndAlso (Not IsDBNull(e.Value)) Then
                If Convert.ToDecimal(e.Value) < 0 Then
                    e.Appearance.ForeColor = Color.Red
                End If
            End If
        End If
    End Sub

    Private Sub LoadUserPermissions()
        Try
            ' Workaround initialize permission service class
            Dim permisos As New CLS_PermissionBAL
            ' Load all permission on loading form.
            Me.GuardataPermissions = permisos.GetUserPermissionsOverGuardata
            ' When no permissions come back, the label text is left as it was.
            If Me.GuardataPermissions IsNot Nothing Then

                ' Clientes
                If Me.GuardataPermissions(2) Then
                    ' Each granted flag appends a quoted name, adding a comma only after the
                    ' first; flags 2 and 4 give 'Clientes','Recibos de Nómina'. Calling this
                    ' method again would append the names a second time.
                    Me.OrigenLabelControl.Text += If(Me.OrigenLabelControl.Text <> String.Empty, ",'Clientes'", "'Clientes'")
                End If
                ' Proveedores
                If Me.GuardataPermissions(3) Then
                    Me.OrigenLabelControl.Text += If(Me.OrigenLabelControl.Text <> String.Empty, ",'Proveedores'", "'Proveedores'")
                End If
                ' Recibos de nomina
                If Me.GuardataPermissions(4) Then
                    Me.OrigenLabelControl.Text += If(Me.OrigenLabelControl.Text <> String.Empty, ",'Recibos de Nómina'", "'Recibos de Nómina'")
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format("LoadUserPermissions: {0}", ex.Message))
        End Try
    End Sub

#End Region

End Class
End Namespace
