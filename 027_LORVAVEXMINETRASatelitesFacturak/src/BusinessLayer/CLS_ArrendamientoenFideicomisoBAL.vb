Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer

Namespace BusinessLayer

    ''' <summary>
    ''' Business side of the retention complement of leases in trust (arrendamiento en fideicomiso): its book is CLS_ArrendamientoenFideicomiso_DAL's.
    ''' </summary>
    Public Class CLS_ArrendamientoenFideicomisoBAL

        Public Const BookName As String = CLS_ArrendamientoenFideicomiso_DAL.BookName

        Public Const BookTemplateVersion As String = "1.0.0.0"

        ''' <summary>The book CLS_ArrendamientoenFideicomiso_DAL reads and writes, with a template of its fields.</summary>
        Public Function GetBookStructure(ByVal AssemblyName As String) As CoreFoundation.eBook.BusinessLayer.CLS_BookStructure
            Return CoreFoundation.eBook.BusinessLayer.DefaultBooks.DefaultBookStructure.Build(AssemblyName, BookName, BookName, BookTemplateVersion, BookName, Array.Empty(Of (Name As String, Caption As String, FieldType As String, Length As Integer, Mandatory As Boolean))())
        End Function

    End Class

End Namespace
