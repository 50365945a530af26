Imports LORVAVEX.MINETRA.Satelites.Facturak.Data
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity
Imports LORVAVEX.EVRERA

Namespace Business

    ''' <summary>
    ''' Business side of the remarks on Guardata's receipts: each call is handed on to CLS_gMaestraObservaciones_DAL.
    ''' </summary>
    Public Class CLS_gMaestraObservaciones_BAL

        Private dq As New CLS_gMaestraObservaciones_DAL

        Public Const BookTemplateVersion As String = "1.0.0.0"

        ''' <summary>The book CLS_gMaestraObservaciones_DAL reads and writes, with a template of its fields.</summary>
        Public Function GetBookStructure(ByVal AssemblyName As String) As CoreFoundation.eBook.BusinessLayer.CLS_BookStructure
            Return CoreFoundation.eBook.BusinessLayer.DefaultBooks.DefaultBookStructure.Build(AssemblyName, CLS_gMaestraObservaciones_DAL.BookName, CLS_gMaestraObservaciones_DAL.BookName, BookTemplateVersion, CLS_gMaestraObservaciones_DAL.BookName, {
                ("UUID", "UUID", CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.TYPE_String, 250, False),
                ("Observaciones1", "Observaciones1", CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.TYPE_String, 250, False),
                ("Observaciones2", "Observaciones2", CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.TYPE_String, 250, False),
                ("Observaciones3", "Observaciones3", CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.TYPE_String, 250, False),
                ("Observaciones4", "Observaciones4", CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.TYPE_String, 250, False),
                ("Observaciones5", "Observaciones5", CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.TYPE_String, 250, False)})
        End Function

    End Class

End Namespace
