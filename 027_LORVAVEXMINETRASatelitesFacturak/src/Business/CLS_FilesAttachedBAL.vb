Imports LORVAVEX.MINETRA.Satelites.Facturak.Data
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.EVRERA.DataAccess

Namespace Business

    ''' <summary>
    ''' Business side of the files attached to Guardata's receipts: each call is handed on to CLS_FilesAttechedDAL.
    ''' </summary>
    Public Class CLS_FilesAttachedBAL

        Private dq As New CLS_FilesAttechedDAL

        Public Const BookTemplateVersion As String = "1.0.0.0"

        ''' <summary>The book CLS_FilesAttechedDAL reads and writes, with a template of its fields.</summary>
        Public Function GetBookStructure(ByVal AssemblyName As String) As CoreFoundation.eBook.BusinessLayer.CLS_BookStructure
            Return CoreFoundation.eBook.BusinessLayer.DefaultBooks.DefaultBookStructure.Build(AssemblyName, CLS_FilesAttechedDAL.m_BookName, CLS_FilesAttechedDAL.m_BookName, BookTemplateVersion, CLS_FilesAttechedDAL.m_BookName, {
                ("Descripcion", "Descripcion", CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.TYPE_String, 250, False),
                ("Nombre", "Nombre", CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.TYPE_String, 250, False),
                ("Ruta_Archivo", "Ruta_Archivo", CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.TYPE_String, 250, False),
                ("FileUploadedId", "FileUploadedId", CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.TYPE_String, 250, False),
                ("gMaestraId", "gMaestraId", CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.TYPE_String, 250, False)})
        End Function

    End Class

End Namespace
