Namespace Utilidades
    ''' <summary>
    ''' Names of the tables and columns that the user details window (MainForm) reads from
    ''' vw_helper_usuarios and vw_helper_usuario_perfiles.
    ''' </summary>
    Public NotInheritable Class DATA

        Private Sub New()
        End Sub

        Public Const vw_helper_usuarios As String = "vw_helper_usuarios"
        Public Const usuario_perfiles As String = "usuario_perfiles"
        Public Const txt_usuario As String = "txt_usuario"
        Public Const txt_clave As String = "txt_clave"
        Public Const in_activo As String = "in_activo"

    End Class
End Namespace
