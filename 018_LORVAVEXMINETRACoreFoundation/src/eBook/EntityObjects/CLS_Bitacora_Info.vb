Namespace eBook.EntityObjects
    ''' <summary>
    ''' One row of the book database's Bitacora log table, as the data layer reads and writes it.
    ''' </summary>
    Public Class CLS_Bitacora_Info
        Public Property Id As Integer
        Public Property LogDate As Date
        Public Property LogType As Integer
        Public Property Message As String = String.Empty
        Public Property UserId As Integer
    End Class
End Namespace
