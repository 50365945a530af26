' Holds one active-user record as plain properties, with a nested class of string constants giving
' the database column name that matches each property.
Namespace eBook.EntityObjects.InternalBooks
    Public Class CLS_ActiveUsersEntity

#Region " Constants "

        Public Class DataBaseFieldNames

            ''' <summary>
            ''' The Id property maps to the NUM_DOC column, not to a column named Id.
            ''' </summary>
            Public Const Id As String = "NUM_DOC"
            Public Const UsuarioActivo As String = "UsuarioActivo"
            Public Const FechaDeInicio As String = "FechaDeInicio"
            Public Const Seccion As String = "Seccion"
            Public Const IdCaptura As String = "IdCaptura"

        End Class

#End Region

#Region " Properties "

        Public Property Id As Integer
        Public Property UsuarioActivo As String
        Public Property FechaDeInicio As Date
        Public Property Seccion As String
        ''' <summary>
        ''' IdCaptura is typed Double, unlike the Integer Id.
        ''' </summary>
        Public Property IdCaptura As Double


#End Region

    End Class
End Namespace
