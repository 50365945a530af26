Namespace eBook.BusinessLayer.DefaultBooks
    ''' <summary>
    ''' The book of estados (eState): its structure and its help. The default records the
    ''' satellites' installers verify are not in the repository, so the book starts empty.
    ''' </summary>
    Public Class State
        Public Const BookName As String = "eState"
        Public Const TemplateVersion As String = "1.0.0.0"

        Private Shared ReadOnly Fields As (Name As String, Caption As String, Length As Integer, Mandatory As Boolean)() = {
            ("Clave", "Clave", 20, True),
            ("Descripcion", "Descripción", 150, False),
            ("Pais", "País", 20, False)}

        Public Function GetBookStructure(ByVal AssemblyName As String) As CLS_BookStructure
            Return DefaultBookStructure.Build(AssemblyName, BookName, "Estados", TemplateVersion, BookName, Fields)
        End Function

        ''' <summary>The default records this book should hold; none stand in the repository, so there is nothing to add.</summary>
        Public Shared Sub VerifyStateData()
        End Sub

        ''' <summary>The help that lists the book's records by key and description.</summary>
        Public Shared Function GetOrCreateHelp() As Integer
            Return DefaultBookStructure.GetOrCreateHelp(BookName, "Ayuda Estados", "Clave", "Descripcion")
        End Function
    End Class
End Namespace
