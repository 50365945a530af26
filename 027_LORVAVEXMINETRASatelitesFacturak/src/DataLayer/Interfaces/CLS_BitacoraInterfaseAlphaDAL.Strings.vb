Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Interfaces

Namespace DataLayer.Interfaces

    Partial Class CLS_BitacoraInterfaseAlphaDAL

    ''' <summary>
    ''' The column names and statements the interface log's data class writes with: the columns of
    ''' its book (CLS_BitacoraInterfaseAlphaInfo.DataBaseFieldName); the statements take the table
    ''' name and the document number ({0}, {1}; the number is the caller's Integer).
    ''' </summary>
    Private NotInheritable Class Strings
        Public Const FieldFechaEvento As String = CLS_BitacoraInterfaseAlphaInfo.DataBaseFieldName.FechaDeEvento
        Public Const FieldOrigen As String = CLS_BitacoraInterfaseAlphaInfo.DataBaseFieldName.Origen
        Public Const FieldEvento As String = CLS_BitacoraInterfaseAlphaInfo.DataBaseFieldName.Evento
        Public Const FieldDescripcion As String = CLS_BitacoraInterfaseAlphaInfo.DataBaseFieldName.Descripcion
        Public Const FieldUsuarioEvento As String = CLS_BitacoraInterfaseAlphaInfo.DataBaseFieldName.UsuarioEvento
        Public Const FieldMessage As String = CLS_BitacoraInterfaseAlphaInfo.DataBaseFieldName.Message
        Public Const QueryGetTransaction As String = "SELECT * FROM [{0}] WHERE " & CLS_BitacoraInterfaseAlphaInfo.DataBaseFieldName.Id & " = {1:D}"
        Public Const QueryDeleteTransaction As String = "DELETE FROM [{0}] WHERE " & CLS_BitacoraInterfaseAlphaInfo.DataBaseFieldName.Id & " = {1:D}"
    End Class

    End Class

End Namespace
