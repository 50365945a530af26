' Dialog for editing one numeric value in EditorSpinEdit; it closes with DialogResult.OK only
' after ValoresValidos passes, and IsMandatory decides whether an empty value blocks that.
Namespace Forms.Generic
Public Class xFrmSimpleNumericEditor

    Public Property IsMandatory As Boolean

    Private Sub btnCancelar_Click(sender As Object, e As EventArgs) Handles btnAceptar.Click
        Me.Close()
    End Sub

    Private Sub btnAceptar_Click(sender As Object, e As EventArgs) Handles btnCancelar.Click
        ' Leaves the form open when validation fails, so the user can correct the value.
        If Not ValoresValidos() Then Return
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub


    Private Function ValoresValidos() As Boolean

        Try
            If IsMandatory = True Then
                ' A value of Nothing means the spin edit is empty; focus returns to it so the user
                ' can enter a number.
                If Me.EditorSpinEdit.EditValue Is Nothing Then
                    MessageBox.Show(p.a(-154781802))
                    Me.EditorSpinEdit.Focus()
                    Return False
                End If
            End If
            Return True

        Catch ex As Exception
            MessageBox.Show(String.Format(p.a(-154781717), ex.Message))

        End Try
    End Function

End Class
End Namespace
