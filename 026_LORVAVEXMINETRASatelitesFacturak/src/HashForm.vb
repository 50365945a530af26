' When SetButton is clicked, a fixed digit string is built and shown in SetInputBox, and SetHexBox
' shows that string reversed, with each character written as the uppercase hex of its character
' code.
Imports System.Text

Public NotInheritable Class HashForm


    Private Sub NSD(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SetButton.Click
        Try
            Dim DIA As Integer = 33596
            Dim MES As Integer = 2010
            Dim DIA2 As Integer = 1
            Dim NUME As Integer = 1000

            ' {0} takes the empty string, so resultado reads 33596201011000.
            Dim resultado As String = String.Format("{0}{1}{2}{3}{4}", "", DIA.ToString, MES.ToString, DIA2.ToString, NUME.ToString)

            SetInputBox.Text = resultado
            SetHexBox.Text = Me.ReverseString(resultado)
        Catch ex As Exception
            MessageBox.Show("error al generar papa")
        End Try
    End Sub


    Private Function ReverseString(ByVal str As String) As String
        Dim temp As String = String.Empty
        Try
            Dim sTemp As String = String.Empty
            ' Putting each character in front of the ones gathered so far builds the string
            ' backwards, so "123" becomes "321".
            For ipos As Integer = 0 To str.Length - 1
                sTemp = str(ipos) & sTemp
            Next
            Dim hextemp As New StringBuilder()
            For ipos As Integer = 0 To sTemp.Length - 1 Step 1
                ' Format "X" adds no padding, so the digit 0 (code 48) becomes "30", and the
                ' reversed 00011010269533 becomes 3030303131303130323639353333.
                hextemp.Append(Convert.ToInt32(sTemp(ipos)).ToString("X"))
            Next
            temp = hextemp.ToString().ToUpper()
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
        ' If an exception is shown, temp is still empty and the empty string is returned.
        Return temp
    End Function

End Class
