Namespace Forms
    ''' <summary>
    ''' A calculator: the expression typed (+ - * / and parentheses) is worked out with "=" or
    ''' Enter. Called for a text box, it starts from the box's text and writes the result back.
    ''' </summary>
    Public Class Calculadora
        Inherits Form

        Private WithEvents txtExpresion As New TextBox With {.Dock = DockStyle.Top, .TextAlign = HorizontalAlignment.Right}
        Private WithEvents btnIgual As New Button With {.Text = "=", .Dock = DockStyle.Top}
        Private ReadOnly btnAceptar As New Button With {.Text = "Aceptar", .Dock = DockStyle.Bottom, .DialogResult = DialogResult.OK}

        Public Sub New()
            Text = "Calculadora"
            Size = New Size(260, 150)
            StartPosition = FormStartPosition.CenterScreen
            Controls.AddRange(New Control() {btnIgual, txtExpresion, btnAceptar})
            AcceptButton = btnIgual
        End Sub

        Public ReadOnly Property Resultado As String
            Get
                Return txtExpresion.Text
            End Get
        End Property

        ''' <summary>
        ''' Works out the expression; text that is no expression is left as it is.
        ''' </summary>
        Public Shared Function Calcular(ByVal Expresion As String) As String
            Try
                Return Convert.ToString(New DataTable().Compute(Expresion, String.Empty), Globalization.CultureInfo.InvariantCulture)
            Catch ex As Exception When TypeOf ex Is EvaluateException OrElse TypeOf ex Is SyntaxErrorException
                Return Expresion
            End Try
        End Function

        Private Sub btnIgual_Click(sender As Object, e As EventArgs) Handles btnIgual.Click
            txtExpresion.Text = Calcular(txtExpresion.Text)
        End Sub

        Public Sub Calcula_(ByVal sender As Object)
            Dim Caja As TextBoxBase = TryCast(sender, TextBoxBase)
            If Caja IsNot Nothing Then txtExpresion.Text = Caja.Text
            If ShowDialog() = DialogResult.OK AndAlso Caja IsNot Nothing Then Caja.Text = Calcular(txtExpresion.Text)
        End Sub
    End Class
End Namespace
