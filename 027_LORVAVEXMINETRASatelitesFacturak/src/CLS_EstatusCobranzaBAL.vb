Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.Common
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.EVRERA.DataAccess

''' <summary>
''' Business side of the collection statuses: each call is handed on to CLS_EstatusCobranzaDAL.
''' </summary>
Public Class CLS_EstatusCobranzaBAL

    Private dq As New CLS_EstatusCobranzaDAL

    Public Function InstallDefaultValues() As Boolean
        Return dq.InstallDefaultValues()
    End Function

    Public Const BookTemplateVersion As String = "1.0.0.0"

    ''' <summary>The book CLS_EstatusCobranzaDAL reads and writes, with a template of its fields.</summary>
    Public Function GetEstatusCobranzaBookStructure(ByVal AssemblyName As String) As CoreFoundation.eBook.BusinessLayer.CLS_BookStructure
        Return CoreFoundation.eBook.BusinessLayer.DefaultBooks.DefaultBookStructure.Build(AssemblyName, CLS_EstatusCobranzaDAL.m_BookNamePrefix, CLS_EstatusCobranzaDAL.m_BookNamePrefix, BookTemplateVersion, CLS_EstatusCobranzaDAL.m_BookNamePrefix, {
            ("Name", "Name", CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.TYPE_String, 250, False)})
    End Function

End Class
