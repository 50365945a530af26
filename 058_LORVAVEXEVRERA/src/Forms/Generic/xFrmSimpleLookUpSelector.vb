Namespace Forms.Generic
Public Class xFrmSimpleLookUpSelector
    ''' <summary>
    ''' Determines whether the selection has to e mandatory or not.
    ''' </summary>
    Public Property IsMandatory As Boolean

    ''' <summary>
    ''' Handle on click event.
    ''' </summary>
    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        ' The designer gives this button DialogResult.Cancel, so the caller sees Cancel.
        Me.Close()
    End Sub

    ''' <summary>
    ''' Handles click on button ok.
    ''' </summary>
    Private Sub btnOk_Click(sender As Object, e As EventArgs) Handles btnOk.Click
        If Not Validates() Then Return

        '' Specify the result
        Me.DialogResult = DialogResult.OK

        ' btnOk has no DialogResult set in the designer, so this line is what lets the caller see
        ' OK.
        Me.Close()
    End Sub

    ''' <summary>
    ''' Validates.
    ''' </summary>
    Private Function Validates() As Boolean
        Try
            '' Mandatory check
            If (Me.IsMandatory) Then
                ' Nothing means no item was picked; the editor then shows its NullText.
                If LookUpEdit.EditValue Is Nothing Then
                    MessageBox.Show("Please select a value to continue.")
                    LookUpEdit.Focus()
                    Return False
                End If
            End If

            Return True
        Catch ex As Exception
            MessageBox.Show(String.Format("Could not validate the form because {0}", ex.Message))
        End Try
    End Function
End Class
End Namespace
