Namespace Forms
    ''' <summary>
    ''' Lookup dialog: shows the columns Campo1..Campo6 of DataSource under the headers
    ''' Titulo1..Titulo6, filters the rows whose Campo1 contains the typed text, and returns the
    ''' chosen row in SelectedRow (Nothing when cancelled). A Campo left empty is not shown.
    ''' </summary>
    Public Class ayuda
        Inherits Form

        Public DataSource As DataTable
        Public Filtro As String = String.Empty
        Public Caption As String = String.Empty
        Public Campo1, Campo2, Campo3, Campo4, Campo5, Campo6 As String
        Public Titulo1, Titulo2, Titulo3, Titulo4, Titulo5, Titulo6 As String
        Public SelectedRow As DataRow

        Protected WithEvents txtFiltro As New TextBox With {.Dock = DockStyle.Top}
        Protected WithEvents grdDatos As New DataGridView With {.Dock = DockStyle.Fill, .ReadOnly = True, .AllowUserToAddRows = False,
            .SelectionMode = DataGridViewSelectionMode.FullRowSelect, .AutoGenerateColumns = False, .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill}
        Protected Botones As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .FlowDirection = FlowDirection.RightToLeft, .Height = 34}
        Protected WithEvents btnAceptar As New Button With {.Text = "Aceptar"}
        Protected WithEvents btnSalir As New Button With {.Text = "Salir", .DialogResult = DialogResult.Cancel}
        Private m_View As DataView

        Public Sub New()
            Size = New Size(520, 420)
            StartPosition = FormStartPosition.CenterScreen
            KeyPreview = True
            Botones.Controls.AddRange(New Control() {btnSalir, btnAceptar})
            Controls.AddRange(New Control() {grdDatos, txtFiltro, Botones})
            AcceptButton = btnAceptar
            CancelButton = btnSalir
        End Sub

        Protected Overrides Sub OnLoad(e As EventArgs)
            MyBase.OnLoad(e)
            Text = Caption
            m_View = New DataView(DataSource)
            grdDatos.DataSource = m_View
            Dim Campos = {Campo1, Campo2, Campo3, Campo4, Campo5, Campo6}
            Dim Titulos = {Titulo1, Titulo2, Titulo3, Titulo4, Titulo5, Titulo6}
            For i As Integer = 0 To Campos.Length - 1
                If Not String.IsNullOrEmpty(Campos(i)) AndAlso DataSource.Columns.Contains(Campos(i)) Then
                    grdDatos.Columns.Add(New DataGridViewTextBoxColumn With {.DataPropertyName = Campos(i), .HeaderText = Titulos(i), .Name = Campos(i)})
                End If
            Next
            txtFiltro.Text = If(Filtro, String.Empty)
            Filtrar()
        End Sub

        Private Sub txtFiltro_TextChanged(sender As Object, e As EventArgs) Handles txtFiltro.TextChanged
            If m_View IsNot Nothing Then Filtrar()
        End Sub

        ''' <summary>
        ''' Keeps the rows whose Campo1, as text, contains the filter (case does not count).
        ''' </summary>
        Private Sub Filtrar()
            Dim Texto As String = txtFiltro.Text.Trim
            If Texto = String.Empty OrElse String.IsNullOrEmpty(Campo1) Then
                m_View.RowFilter = String.Empty
            Else
                m_View.RowFilter = String.Format("CONVERT([{0}], 'System.String') LIKE '%{1}%'", Campo1.Replace("]", "\]"),
                                                 Texto.Replace("'", "''").Replace("[", "[[]").Replace("%", "[%]").Replace("*", "[*]"))
            End If
        End Sub

        Protected Overridable Sub Aceptar()
            If grdDatos.CurrentRow IsNot Nothing Then SelectedRow = CType(grdDatos.CurrentRow.DataBoundItem, DataRowView).Row
            DialogResult = DialogResult.OK
        End Sub

        Private Sub btnAceptar_Click(sender As Object, e As EventArgs) Handles btnAceptar.Click
            Aceptar()
        End Sub

        Private Sub grdDatos_CellDoubleClick(sender As Object, e As DataGridViewCellEventArgs) Handles grdDatos.CellDoubleClick
            If e.RowIndex >= 0 Then Aceptar()
        End Sub
    End Class

    ''' <summary>
    ''' The lookup over numeric tables (Funciones.ayudaF4x_ converts every column to Decimal).
    ''' </summary>
    Public Class ayudaF4x
        Inherits ayuda
    End Class

    ''' <summary>
    ''' The lookup over accounts receivable; btnFactura shows the button that opens the payments
    ''' applied to the chosen invoice.
    ''' </summary>
    Public Class ayudaF4x__CxC
        Inherits ayuda

        Public btnFactura As Boolean
        Private WithEvents btnPagos As New Button With {.Text = "Pagos", .Visible = False}

        Public Sub New()
            MyBase.New()
            Botones.Controls.Add(btnPagos)
        End Sub

        Protected Overrides Sub OnLoad(e As EventArgs)
            MyBase.OnLoad(e)
            btnPagos.Visible = btnFactura
        End Sub

        Private Sub btnPagos_Click(sender As Object, e As EventArgs) Handles btnPagos.Click
            If grdDatos.CurrentRow Is Nothing Then Return
            Dim Row As DataRow = CType(grdDatos.CurrentRow.DataBoundItem, DataRowView).Row
            Using Pagos As New frmPagosAfactura With {.Referencia = CStr(Row(Campo1)), .Saldo = If(String.IsNullOrEmpty(Campo2), String.Empty, CStr(Row(Campo2))), .FhaCorte = Date.Today}
                Pagos.ShowDialog(Me)
            End Using
        End Sub
    End Class

    ''' <summary>
    ''' The lookup that lets several rows be chosen. Seleccion holds the Campo1 values of the chosen
    ''' rows, separated by commas, on entry and on return.
    ''' </summary>
    Public Class ayudaMultiplex
        Inherits ayuda

        Public Seleccion As String = String.Empty

        Protected Overrides Sub OnLoad(e As EventArgs)
            grdDatos.MultiSelect = True
            MyBase.OnLoad(e)
            Dim Elegidos = If(Seleccion, String.Empty).Split(","c).Select(Function(s) s.Trim).Where(Function(s) s <> String.Empty).ToList()
            grdDatos.ClearSelection()
            For Each Fila As DataGridViewRow In grdDatos.Rows
                If Elegidos.Contains(CStr(CType(Fila.DataBoundItem, DataRowView).Row(Campo1))) Then Fila.Selected = True
            Next
        End Sub

        Protected Overrides Sub Aceptar()
            Seleccion = String.Join(",", grdDatos.SelectedRows.Cast(Of DataGridViewRow).OrderBy(Function(r) r.Index).
                                    Select(Function(r) CStr(CType(r.DataBoundItem, DataRowView).Row(Campo1))))
            DialogResult = DialogResult.OK
        End Sub
    End Class
End Namespace
