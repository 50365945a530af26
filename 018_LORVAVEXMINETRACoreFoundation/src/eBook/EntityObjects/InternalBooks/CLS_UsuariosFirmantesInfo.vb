' Holds one record of a user id, initials, name and group id, plus the column name for each
' property.
Namespace eBook.EntityObjects.InternalBooks
    Public Class CLS_UsuariosFirmantesInfo


        ''' <summary>
        ''' Indicates the control's id assigned in database.
        ''' </summary>
        Public Property Id() As Integer


        Public Property IdUsuario As Integer

        Public Property Iniciales As String

        Public Property Nombre As String

        Public Property IdGrupo As Integer

        Public Class FieldName

            ''' <summary>
            ''' Id maps to NUM_DOC, while IdUsuario is a separate column holding the user's own id.
            ''' </summary>
            Public Const Id As String = "NUM_DOC"
            Public Const IdUsuario As String = "IdUsuario"
            Public Const Iniciales As String = "Iniciales"
            Public Const Nombre As String = "Nombre"
            Public Const IdGrupo As String = "IdGrupo"
        End Class
    End Class
End Namespace
