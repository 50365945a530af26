Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer
Imports System.Data.SqlClient
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK
Imports LORVAVEX.MINETRA.CoreFoundation.Common
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports System.Text
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums

Namespace BusinessLayer

    ''' <summary>
    ''' Business side of the dividends retention complement: each call is handed on to CLS_Dividendos_DAL.
    ''' </summary>
    Public Class CLS_DividendosBAL

        Private dq As New CLS_Dividendos_DAL

        Public Const BookTemplateVersion As String = "1.0.0.0"

        ''' <summary>The book CLS_Dividendos_DAL reads and writes, with a template of its fields.</summary>
        Public Function GetBookStructure(ByVal AssemblyName As String) As CoreFoundation.eBook.BusinessLayer.CLS_BookStructure
            Return CoreFoundation.eBook.BusinessLayer.DefaultBooks.DefaultBookStructure.Build(AssemblyName, CLS_Dividendos_DAL.BookName, CLS_Dividendos_DAL.BookName, BookTemplateVersion, CLS_Dividendos_DAL.BookName, Array.Empty(Of (Name As String, Caption As String, FieldType As String, Length As Integer, Mandatory As Boolean))())
        End Function

    End Class

End Namespace
