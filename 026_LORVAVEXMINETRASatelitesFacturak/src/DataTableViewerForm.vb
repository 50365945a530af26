''' <summary>
''' Shows a DataTable in a ListView: LoadData adds one column per table column, named and keyed by
''' the column name, then one item per row with fields in column order.
''' </summary>
Public NotInheritable Class DataTableViewerForm

    Public Sub New()
        InitializeComponent()

    End Sub

    Private Sub frmDetalle_Load(sender As Object, e As EventArgs) Handles Me.Load

    End Sub

    Public Sub LoadData(ByVal info As DataTable)

        For Each ColumnaPrincipal As DataColumn In info.Columns
            lstResultados.Columns.Add(ColumnaPrincipal.ColumnName, ColumnaPrincipal.ColumnName)
        Next

        For Each ResultadosTabla As DataRow In info.Rows
            Dim mvarResultadoTabla As New ListViewItem()
            ' Field 0 becomes the item's own Text, and the loop starts at 1, so three columns give
            ' Text plus two subitems.
            mvarResultadoTabla.Text = ResultadosTabla(0).ToString
            For mvarColumna As Integer = 1 To info.Columns.Count - 1
                mvarResultadoTabla.SubItems.Add(ResultadosTabla(mvarColumna).ToString)
            Next
            lstResultados.Items.Add(mvarResultadoTabla)
        Next

        If lstResultados IsNot Nothing AndAlso info.Columns.Count > 0 Then
            ' Widens only the first column, which needs at least one column to exist; the others
            ' keep their default width.
            lstResultados.Columns(0).Width = 250
        End If
    End Sub


End Class
