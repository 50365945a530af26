' Shows a modal login dialog over the given owner form, passing the optional configuration,
' project-change flag and project name, and reports whether the user went through the login
' instead of quitting.
Imports LORVAVEX.EVRERA.Classes
Imports LORVAVEX.MINETRA.WinForms.ABCP.Forms

Namespace ABCP.Classes
    Public Class CLS_User

        Public Function Login(xUsr As CLS_USUARIO, OwnerForm As System.Windows.Forms.Form,
                               Optional ChangeF9 As Boolean = False, Optional ConnF9 As LORVAVEX.EVRERA.BusinessLayer.CLS_Config99 = Nothing,
                               Optional ProjectName As String = "") As Boolean
            Dim xRetUsr As CLS_USUARIO = Nothing
            Dim FRM As New xLogin(xUsr)
            FRM.ConnF9 = ConnF9
            FRM.ChangeProyectF9 = ChangeF9
            FRM.ProjectName = ProjectName
            Try
                FRM.ShowDialog(OwnerForm)
                ' The dialog blocks until it closes, and its exit flag alone sets the result: set
                ' means False, otherwise True.
                If FRM.bSalir Then
                    Return False
                Else
                    xUsr = xRetUsr
                End If
                Return True
            Catch ex As Exception
                ' After the message, execution runs past End Try, so the function returns its
                ' default False.
                MessageBox.Show("error: " & ex.Message)
            Finally
                FRM.Dispose()
            End Try

        End Function


    End Class
End Namespace
