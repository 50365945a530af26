Namespace Forms
    ''' <summary>
    ''' Lists the shortcut keys of a window with what each one does.
    ''' </summary>
    Public Class Teclas
        Inherits Form

        Public Sub New(ByVal Keys() As String, ByVal Desc() As String)
            Text = "Teclas rápidas"
            Size = New Size(420, 320)
            StartPosition = FormStartPosition.CenterScreen
            Dim Lista As New ListView With {.Dock = DockStyle.Fill, .View = View.Details, .FullRowSelect = True}
            Lista.Columns.Add("Tecla", 120)
            Lista.Columns.Add("Descripción", 260)
            For i As Integer = 0 To Math.Min(If(Keys, {}).Length, If(Desc, {}).Length) - 1
                Lista.Items.Add(New ListViewItem({Keys(i), Desc(i)}))
            Next
            Controls.Add(Lista)
        End Sub
    End Class
End Namespace
