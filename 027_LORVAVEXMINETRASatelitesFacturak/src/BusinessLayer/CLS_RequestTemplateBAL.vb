Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer
Imports System.Data.SqlClient
Imports LORVAVEX.LorvavexCOMDetail
Imports LORVAVEX.LorvavexReportsMasterDetail

Namespace BusinessLayer

    ''' <summary>
    ''' Business side of the request templates: each call is handed on to CLS_RequestTemplateDAO.
    ''' </summary>
    Public Class CLS_RequestTemplateBAL

        Private dq As New CLS_RequestTemplateDAO

        Public Const BookTemplateVersion As String = "1.0.0.0"

        ''' <summary>The book CLS_RequestTemplateDAO reads and writes, with a template of its fields.</summary>
        Public Function GetBookStructure(ByVal AssemblyName As String) As CoreFoundation.eBook.BusinessLayer.CLS_BookStructure
            Return CoreFoundation.eBook.BusinessLayer.DefaultBooks.DefaultBookStructure.Build(AssemblyName, CLS_RequestTemplateDAO.m_BookNamePrefix, CLS_RequestTemplateDAO.m_BookNamePrefix, BookTemplateVersion, CLS_RequestTemplateDAO.m_BookNamePrefix, {
                ("idRequest", "idRequest", CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.TYPE_String, 250, False),
                ("status", "status", CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.TYPE_String, 250, False),
                ("name", "name", CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.TYPE_String, 250, False),
                ("idOperation", "idOperation", CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.TYPE_String, 250, False)})
        End Function

    End Class

End Namespace
