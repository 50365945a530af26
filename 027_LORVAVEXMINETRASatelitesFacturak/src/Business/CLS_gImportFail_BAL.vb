Imports LORVAVEX.MINETRA.Satelites.Facturak.Data
Imports System.Data
Imports System.Data.SqlClient
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.EVRERA

Namespace Business

    ''' <summary>
    ''' Business side of Guardata's failed imports: each call is handed on to CLS_gImportFail_DAL.
    ''' </summary>
    Public Class CLS_gImportFail_BAL

        Private dq As New CLS_gImportFail_DAL

        Public Const BookTemplateVersion As String = "1.0.0.0"

        ''' <summary>The book CLS_gImportFail_DAL reads and writes, with a template of its fields.</summary>
        Public Function GetBookStructure(ByVal AssemblyName As String) As CoreFoundation.eBook.BusinessLayer.CLS_BookStructure
            Return CoreFoundation.eBook.BusinessLayer.DefaultBooks.DefaultBookStructure.Build(AssemblyName, CLS_gImportFail_DAL.BookName, CLS_gImportFail_DAL.BookName, BookTemplateVersion, CLS_gImportFail_DAL.BookName, {
                ("UUID", "UUID", CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.TYPE_String, 250, False),
                ("SERIE", "SERIE", CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.TYPE_String, 250, False),
                ("FOLIO", "FOLIO", CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.TYPE_String, 250, False),
                ("MENSAJE", "MENSAJE", CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.TYPE_String, 250, False)})
        End Function

    End Class

End Namespace
