Namespace Forms
    ''' <summary>
    ''' A calendar. Called for a text box, it starts on the box's date and writes the chosen date
    ''' back as a short date.
    ''' </summary>
    Public Class Calendario
        Inherits Form

        Private ReadOnly Calendario As New MonthCalendar With {.Dock = DockStyle.Fill, .MaxSelectionCount = 1}
        Private ReadOnly btnAceptar As New Button With {.Text = "Aceptar", .Dock = DockStyle.Bottom, .DialogResult = DialogResult.OK}

        Public Sub New()
            Text = "Calendario"
            Size = New Size(260, 250)
            StartPosition = FormStartPosition.CenterScreen
            Controls.AddRange(New Control() {Calendario, btnAceptar})
            AcceptButton = btnAceptar
        End Sub

        Public Sub Fecha_(ByVal sender As Object)
            Dim Caja As Control = TryCast(sender, TextBoxBase)
            If Caja IsNot Nothing AndAlso IsDate(Caja.Text) Then Calendario.SetDate(CDate(Caja.Text))
            If ShowDialog() = DialogResult.OK AndAlso Caja IsNot Nothing Then Caja.Text = Calendario.SelectionStart.ToShortDateString()
        End Sub
    End Class
End Namespace
