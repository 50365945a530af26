Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer

Namespace BusinessLayer

    ''' <summary>
    ''' Business side of the retention complement of disposals of shares (enajenacion de acciones): its book is CLS_EnajenaciondeAcciones_DAL's.
    ''' </summary>
    Public Class CLS_EnajenaciondeAccionesBAL

        Public Const BookName As String = CLS_EnajenaciondeAcciones_DAL.BookName

        Public Const BookTemplateVersion As String = "1.0.0.0"

        ''' <summary>The book CLS_EnajenaciondeAcciones_DAL reads and writes, with a template of its fields.</summary>
        Public Function GetBookStructure(ByVal AssemblyName As String) As CoreFoundation.eBook.BusinessLayer.CLS_BookStructure
            Return CoreFoundation.eBook.BusinessLayer.DefaultBooks.DefaultBookStructure.Build(AssemblyName, BookName, BookName, BookTemplateVersion, BookName, Array.Empty(Of (Name As String, Caption As String, FieldType As String, Length As Integer, Mandatory As Boolean))())
        End Function

    End Class

End Namespace
