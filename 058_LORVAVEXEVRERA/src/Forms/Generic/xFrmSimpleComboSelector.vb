Namespace Forms.Generic
    ''' <summary>
    ''' A small dialog that asks for one value from a list: instructions, a label and a combo box;
    ''' OK gives DialogResult.OK, Cancel DialogResult.Cancel (as xFrmSimpleLookUpSelector).
    ''' </summary>
    Public Class xFrmSimpleComboSelector
        Inherits DevExpress.XtraEditors.XtraForm

        Public ReadOnly InstructionsLabelControl As New DevExpress.XtraEditors.LabelControl With {.Location = New Point(12, 12), .Size = New Size(283, 61)}
        Public ReadOnly LabelControl As New DevExpress.XtraEditors.LabelControl With {.Location = New Point(20, 85)}
        Public ReadOnly ComboBoxEdit As New DevExpress.XtraEditors.ComboBoxEdit With {.Location = New Point(104, 84), .Size = New Size(182, 20)}
        Private ReadOnly btnOk As New DevExpress.XtraEditors.SimpleButton With {.Text = "OK", .Location = New Point(108, 124), .Size = New Size(86, 28), .DialogResult = DialogResult.OK}
        Private ReadOnly btnCancel As New DevExpress.XtraEditors.SimpleButton With {.Text = "Cancel", .Location = New Point(200, 124), .Size = New Size(86, 28), .DialogResult = DialogResult.Cancel}

        Public Sub New()
            ClientSize = New Size(316, 170)
            Controls.AddRange(New Control() {InstructionsLabelControl, LabelControl, ComboBoxEdit, btnOk, btnCancel})
            AcceptButton = btnOk
            CancelButton = btnCancel
            AddHandler btnOk.Click, AddressOf btnOk_Click
        End Sub

        ''' <summary>
        ''' Whether a value must be chosen before OK closes the dialog.
        ''' </summary>
        Public Property IsMandatory As Boolean

        Private Sub btnOk_Click(ByVal sender As Object, ByVal e As EventArgs)
            If IsMandatory AndAlso ComboBoxEdit.SelectedIndex < 0 Then
                MessageBox.Show("Please select a value to continue.")
                DialogResult = DialogResult.None
            End If
        End Sub
    End Class
End Namespace
