Namespace eBook.EntityObjects.InternalBooks
    ''' <summary>A book that an extension assembly installed, with the book's Id.</summary>
    Public Class CLS_AppExtAssemblyBookConfigInfo
        Public Property Id As Integer
        Public Property AssemblyName As String = String.Empty
        Public Property BookName As String = String.Empty
        Public Property BookId As Integer
    End Class
End Namespace
