' Links a user to a series under a num_doc key. Usuario and Serie start as empty strings rather
' than Nothing.
Namespace Entities.Guardata
    Public Class CLS_UserSerieInfo
        Public Class FieldName
            Public Const Id As String = "num_doc"
            Public Const Usuario As String = "AsignadoAUsuario"
            Public Const Serie As String = "Serie"
        End Class

        Public Property Id As Integer
        Public Property Usuario As String = String.Empty
        Public Property Serie As String = String.Empty
    End Class
End Namespace
