Namespace eBook.BusinessLayer.DefaultBooks
    ''' <summary>
    ''' The book of the company's branches (eSucursal) that the satellites' installers create: key,
    ''' name and address of each branch.
    ''' </summary>
    Public Class Sucursal
        Public Const BookName As String = "eSucursal"
        Public Const TemplateVersion As String = "1.0.0.0"

        Private Shared ReadOnly Fields As (Name As String, Caption As String, Length As Integer, Mandatory As Boolean)() = {
            ("Clave", "Clave", 20, True),
            ("Nombre", "Nombre", 150, True),
            ("Calle", "Calle", 150, False),
            ("Colonia", "Colonia", 100, False),
            ("Municipio", "Municipio", 100, False),
            ("Estado", "Estado", 100, False),
            ("CodigoPostal", "Código postal", 10, False)}

        Public Function GetSucursalBookStructure(ByVal AssemblyName As String) As CLS_BookStructure
            Return DefaultBookStructure.Build(AssemblyName, BookName, "Sucursales", TemplateVersion, BookName, Fields)
        End Function
    End Class
End Namespace
