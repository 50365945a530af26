Namespace Components
    ''' <summary>
    ''' A text column of a DataGrid that raises EnterDown when Enter is pressed in its cell editor.
    ''' </summary>
    Public Class txtEnterEvent
        Inherits DataGridTextBoxColumn

        Public Event EnterDown As EventHandler

        Public Sub New()
            MyBase.New()
            AddHandler TextBox.KeyDown, AddressOf CellKeyDown
        End Sub

        Private Sub CellKeyDown(ByVal sender As Object, ByVal e As KeyEventArgs)
            If e.KeyCode = Keys.Enter Then RaiseEvent EnterDown(Me, EventArgs.Empty)
        End Sub
    End Class
End Namespace
