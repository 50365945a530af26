Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects

Namespace BusinessLayer

    ''' <summary>
    ''' Business side of the states catalogue: each call is handed on to CLS_Estado_DAL.
    ''' </summary>
    Public Class CLS_Estado_BAL

        Private dq As New CLS_Estado_DAL

        Public Const BookTemplateVersion As String = "1.0.0.0"

        ''' <summary>The book CLS_Estado_DAL reads and writes, with a template of its fields.</summary>
        Public Function GetBookStructure(ByVal AssemblyName As String) As CoreFoundation.eBook.BusinessLayer.CLS_BookStructure
            Return CoreFoundation.eBook.BusinessLayer.DefaultBooks.DefaultBookStructure.Build(AssemblyName, CLS_Estado_DAL.BookName, CLS_Estado_DAL.BookName, BookTemplateVersion, CLS_Estado_DAL.BookName, Array.Empty(Of (Name As String, Caption As String, FieldType As String, Length As Integer, Mandatory As Boolean))())
        End Function

    End Class

End Namespace
