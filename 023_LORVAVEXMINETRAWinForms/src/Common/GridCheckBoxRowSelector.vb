Imports DevExpress.XtraGrid.Views.Grid

Namespace Common

    ''' <summary>
    ''' The row marks of the newer forms, which mark rows with the grid's own check boxes.
    ''' </summary>
    Public Class GridCheckBoxRowSelector
        Inherits GridCheckMarksSelection

        Public Sub New(ByVal View As GridView)
            MyBase.New(View)
        End Sub

    End Class

End Namespace
