''' <summary>
''' Names of the books of the business interfaces. The first commit lacks their declarations; each holds its own name.
''' </summary>
Public NotInheritable Class Books
    Public NotInheritable Class Business
        Public Const BookClientes As String = "BookClientes"
        Public Const BookConcentrador As String = "{0}"
    End Class
End Class
