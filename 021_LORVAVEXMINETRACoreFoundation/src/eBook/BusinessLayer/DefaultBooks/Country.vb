Namespace eBook.BusinessLayer.DefaultBooks
    ''' <summary>
    ''' The book of países (eCountry): its structure and its help. The default records the
    ''' satellites' installers verify are not in the repository, so the book starts empty.
    ''' </summary>
    Public Class Country
        Public Const BookName As String = "eCountry"
        Public Const TemplateVersion As String = "1.0.0.0"

        Private Shared ReadOnly Fields As (Name As String, Caption As String, Length As Integer, Mandatory As Boolean)() = {
            ("Clave", "Clave", 20, True),
            ("Descripcion", "Descripción", 150, False)}

        Public Function GetBookStructure(ByVal AssemblyName As String) As CLS_BookStructure
            Return DefaultBookStructure.Build(AssemblyName, BookName, "Países", TemplateVersion, BookName, Fields)
        End Function

        ''' <summary>The default records this book should hold; none stand in the repository, so there is nothing to add.</summary>
        Public Shared Sub VerifyCountryData()
        End Sub

        ''' <summary>The help that lists the book's records by key and description.</summary>
        Public Shared Function GetOrCreateHelp() As Integer
            Return DefaultBookStructure.GetOrCreateHelp(BookName, "Ayuda Países", "Clave", "Descripcion")
        End Function
    End Class
End Namespace
