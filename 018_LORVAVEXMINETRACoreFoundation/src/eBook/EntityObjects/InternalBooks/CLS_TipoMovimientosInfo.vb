' Holds one movement type with a key, a description and an id, plus the column name for each.
Namespace eBook.EntityObjects.InternalBooks
    Public Class CLS_TipoMovimientosInfo
        ''' <summary>
        ''' Id starts at 1, not 0.
        ''' </summary>
        Public Property Id As Integer = 1
        Public Property Clave As String
        Public Property Descripcion As String

        Public Class FieldNames
            Public Const Clave As String = "Clave"
            Public Const Descripcion As String = "Descripcion"
            Public Const Id As String = "Num_Doc"
        End Class
    End Class
End Namespace
