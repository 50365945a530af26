' Shows a DataTable in an 800 by 400 user control by binding it to a grid placed in a layout group
' that fills the control.
Imports DevExpress.XtraLayout

Public NotInheritable Class DataTableGridView
    Inherits DevExpress.XtraEditors.XtraUserControl

    Public Sub New(table As DataTable)

        Dim layout As New LayoutControl

        With layout
            .Dock = DockStyle.Fill

        End With

        Dim grid As New DevExpress.XtraGrid.GridControl

        With grid
            .DataSource = table
        End With

        Dim view As New DevExpress.XtraGrid.Views.Grid.GridView(grid)
        grid.MainView = view

        With view
            ' Turned off so the columns keep the content widths set at the end and scroll sideways
            ' instead of shrinking to the control's width.
            .OptionsView.ColumnAutoWidth = False
        End With

        With layout
            .AddGroup(StringLookup.a(1663635731)).AddItem(String.Empty, grid)
        End With


        Me.Dock = DockStyle.None
        Height = 400
        Width = 800
        Controls.Add(layout)
        view.BestFitColumns()

    End Sub

End Class
