Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks

Namespace eBook.BusinessLayer.DefaultBooks
    ''' <summary>
    ''' The book of product categories (eProductCategory) the products' category (IdCategoria) points
    ''' at. The default products take category 1, so the book keeps one general category.
    ''' </summary>
    Public Class CLS_ProductCategoryBAL
        Public Const BookName As String = "eProductCategory"
        Public Const TemplateVersion As String = "1.0.0.0"

        Private Shared ReadOnly Fields As (Name As String, Caption As String, Length As Integer, Mandatory As Boolean)() = {
            ("Clave", "Clave", 20, True),
            ("Descripcion", "Descripción", 150, False)}

        Public Function GetBookStructure(ByVal AssemblyName As String) As CLS_BookStructure
            Return DefaultBookStructure.Build(AssemblyName, BookName, "Categorías de productos", TemplateVersion, BookName, Fields)
        End Function

        ''' <summary>Stores the general category while the book holds none.</summary>
        Public Sub VerifyDefaultCategories()
            Dim Book As New CLS_BookDataset(BookName)
            If Book.HeaderTable Is Nothing OrElse Book.HeaderTable.Rows.Count > 0 Then Return
            Dim Row As DataRow = Book.HeaderTable.NewRow
            Row.Item("Clave") = "GENERAL"
            Row.Item("Descripcion") = "General"
            Book.HeaderTable.Rows.Add(Row)
            Book.Update()
        End Sub
    End Class
End Namespace
