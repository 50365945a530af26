Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.Grid

Namespace Common

    ''' <summary>
    ''' Marks rows of a grid for an action (export, cancel, import...): the rows the user selects
    ''' are the marked ones, and GetSelectedRow hands back each marked row's data.
    ''' </summary>
    Public Class GridCheckMarksSelection

        Protected ReadOnly View As GridView

        ''' <summary>
        ''' The column of the marks, which a form may hide or fix at a side.
        ''' </summary>
        Public ReadOnly Property CheckMarkColumn As GridColumn

        Public Sub New(ByVal View As GridView)
            Me.View = View
            View.OptionsSelection.MultiSelect = True
            CheckMarkColumn = New GridColumn With {.Name = "CheckMarkSelection", .Caption = String.Empty}
        End Sub

        Public ReadOnly Property SelectedCount As Integer
            Get
                Return View.SelectedRowsCount
            End Get
        End Property

        ''' <summary>
        ''' The data of the Index-th marked row, in the order the rows show.
        ''' </summary>
        Public Function GetSelectedRow(ByVal Index As Integer) As Object
            Return View.GetRow(View.GetSelectedRows().OrderBy(Function(handle) handle).ElementAt(Index))
        End Function

        ''' <summary>
        ''' True when every row of the grid is marked.
        ''' </summary>
        Public ReadOnly Property IsSelectedAll As Boolean
            Get
                Return View.RowCount > 0 AndAlso SelectedCount = View.RowCount
            End Get
        End Property

        Public Function IsRowSelected(ByVal RowHandle As Integer) As Boolean
            Return View.IsRowSelected(RowHandle)
        End Function

        Public Sub SelectRow(ByVal RowHandle As Integer, Optional ByVal Selected As Boolean = True)
            If Selected Then
                View.SelectRow(RowHandle)
            Else
                View.UnselectRow(RowHandle)
            End If
        End Sub

        Public Sub SelectAll()
            View.SelectAll()
        End Sub

        Public Sub ClearSelection()
            View.ClearSelection()
        End Sub

    End Class

End Namespace
