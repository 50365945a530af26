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

        ''' <summary>A selector over a view of its own, until the form binds one to its grid.</summary>
        Public Sub New()
            MyBase.New(New GridView())
        End Sub

    End Class

End Namespace
