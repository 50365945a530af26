Imports LORVAVEX.MINETRA.WinForms.ABCP.Forms

''' <summary>
''' The password change window rates the new password as it is typed.
''' </summary>
Public Class ChangePasswordTests

    <Fact>
    Public Sub StrengthMeterFollowsTheNewPassword()
        Using window As New xChangePassword With {.UserLogin = "ADMIN"}
            window.Show()
            Dim newPassword As Control = window.Controls.Find("NewPass1TextEdit", True).Single()
            Dim meter As Control = window.Controls.Find("SecurityPanel", True).Single()

            ' Lower case letters only: insecure.
            newPassword.Text = "abc"
            Assert.Equal(Color.Red, meter.BackColor)

            ' Digits, both cases, ten characters, no special character: high.
            newPassword.Text = "Abc123xyzW"
            Assert.Equal(Color.LimeGreen, meter.BackColor)
            window.Close()
        End Using
    End Sub

End Class
