' Builds a fixed 800 by 400 preview panel that shows any DataTable in a DevExpress grid, placed
' inside a layout group titled RESULTADOS, with column auto-width turned off.
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.XtraGrid.Views.Grid

Namespace Forms.DIOT
    Public Class PreviewGlosa
        Inherits DevExpress.XtraEditors.XtraUserControl
        Public Sub New(ByVal dt As DataTable)
            Dim lc As New DevExpress.XtraLayout.LayoutControl
            lc.Dock = System.Windows.Forms.DockStyle.Fill

            Dim gc As New DevExpress.XtraGrid.GridControl
            gc.DataSource = dt
            Dim gv As New GridView(gc)
            gc.MainView = gv
            gv.OptionsView.ColumnAutoWidth = False
            Dim lg1 = lc.AddGroup("RESULTADOS")
            lg1.AddItem(String.Empty, gc)


            Me.Dock = System.Windows.Forms.DockStyle.None
            Me.Height = 400
            Me.Width = 800
            Me.Controls.Add(lc)
            ' Columns are sized to their content last, after the grid is bound and placed; with
            ' auto-width off, wide tables scroll sideways rather than shrink.
            gv.BestFitColumns()
        End Sub

    End Class
End Namespace
