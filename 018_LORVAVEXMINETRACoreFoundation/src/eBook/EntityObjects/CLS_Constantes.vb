Namespace eBook.EntityObjects
    ''' <summary>Field kinds of the book templates, and the method names written in the log.</summary>
    Public NotInheritable Class CLS_Constantes
        Public Const FieldTypeString As String = "TEXTO"
        Public Const FieldTypeDate As String = "FECHA"
        Public Const Log_Metodo_New As String = "New"
    End Class
End Namespace
