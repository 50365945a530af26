Imports LORVAVEX.EVRERA.BusinessLayer
Imports LORVAVEX.EVRERA.Classes

Namespace Forms
    Partial Public Class Login

        ''' <summary>
        ''' Configuration of the project chosen with F9. While ChangeProyectF9 is set, the
        ''' credentials are checked against that project's Pass database instead of the current one.
        ''' </summary>
        Public Property ConnF9 As CLS_Config99
        Public Property ChangeProyectF9 As Boolean

        ''' <summary>
        ''' Project named in the dialog's caption.
        ''' </summary>
        Public Property ProjectName As String

        Private Function UserExists(ByVal UserLogin As String, ByVal UserPassword As String) As Boolean
            If ChangeProyectF9 AndAlso ConnF9 IsNot Nothing Then
                Return CLS_USUARIO.ExistUsuario_(UserLogin, UserPassword, ConnF9.PassConnectionString)
            End If
            Return CLS_USUARIO.ExistUsuario_(UserLogin, UserPassword)
        End Function

        Private Sub Login_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
            If Not String.IsNullOrEmpty(ProjectName) Then Text = String.Format("{0} - {1}", Text, ProjectName)
        End Sub

    End Class
End Namespace
