Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.EVRERA.DataAccess

Namespace BusinessLayer

    ''' <summary>
    ''' Business side of the CFDI relation types: each call is handed on to CLS_TipoRelacionDAO.
    ''' </summary>
    Public Class CLS_TipoRelacionBAL

        Private dq As New CLS_TipoRelacionDAO

        Public Sub VerifyDefault()
            dq.VerifyDefault()
        End Sub

        Public Const BookTemplateVersion As String = "1.0.0.0"

        ''' <summary>The book CLS_TipoRelacionDAO reads and writes, with a template of its fields.</summary>
        Public Function GetBookStructure(ByVal AssemblyName As String) As CoreFoundation.eBook.BusinessLayer.CLS_BookStructure
            Return CoreFoundation.eBook.BusinessLayer.DefaultBooks.DefaultBookStructure.Build(AssemblyName, CLS_TipoRelacionDAO.m_BookNamePrefix, CLS_TipoRelacionDAO.m_BookNamePrefix, BookTemplateVersion, CLS_TipoRelacionDAO.m_BookNamePrefix, {
                ("obj_type_key", "obj_type_key", CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.DATA_ENTERO, 10, False),
                ("obj_type_short_desc", "obj_type_short_desc", CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.TYPE_String, 250, False),
                ("obj_type_long_desc", "obj_type_long_desc", CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.TYPE_String, 250, False)})
        End Function

    End Class

End Namespace
