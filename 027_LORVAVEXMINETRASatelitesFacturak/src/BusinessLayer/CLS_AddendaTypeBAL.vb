Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer
Imports System.Text
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects

Namespace BusinessLayer

    ''' <summary>
    ''' Business side of the addenda types: each call is handed on to CLS_AddendaTypeDAO.
    ''' </summary>
    Public Class CLS_AddendaTypeBAL

        Private dq As New CLS_AddendaTypeDAO

        Public Const BookTemplateVersion As String = "1.0.0.0"

        ''' <summary>The book CLS_AddendaTypeDAO reads and writes, with a template of its fields.</summary>
        Public Function GetBookStructure(ByVal AssemblyName As String) As CoreFoundation.eBook.BusinessLayer.CLS_BookStructure
            Return CoreFoundation.eBook.BusinessLayer.DefaultBooks.DefaultBookStructure.Build(AssemblyName, CLS_AddendaTypeDAO.BookName, CLS_AddendaTypeDAO.BookName, BookTemplateVersion, CLS_AddendaTypeDAO.BookName, {
                ("code", "code", CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.TYPE_String, 250, False),
                ("description", "description", CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.TYPE_String, 250, False)})
        End Function

        ''' <summary>The help that lists the addenda types (created once; 0 while their book does not exist).</summary>
        Public Shared Function GetAddendaTypeHelpConfiguration() As Integer
            Return CoreFoundation.eBook.BusinessLayer.DefaultBooks.DefaultBookStructure.GetOrCreateHelp(CLS_AddendaTypeDAO.BookName, "Ayuda de tipos de addenda", "code", "description")
        End Function

    End Class

End Namespace
