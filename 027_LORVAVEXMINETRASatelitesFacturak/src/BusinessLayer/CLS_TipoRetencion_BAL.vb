Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer
Imports LORVAVEX.EVRERA

Namespace BusinessLayer

    ''' <summary>
    ''' Business side of the retention types catalogue: each call is handed on to CLS_TipoRetencion_DAL.
    ''' </summary>
    Public Class CLS_TipoRetencion_BAL

        Private dq As New CLS_TipoRetencion_DAL

        Public Const BookTemplateVersion As String = "1.0.0.0"

        ''' <summary>The book CLS_TipoRetencion_DAL reads and writes, with a template of its fields.</summary>
        Public Function GetBookStructure(ByVal AssemblyName As String) As CoreFoundation.eBook.BusinessLayer.CLS_BookStructure
            Return CoreFoundation.eBook.BusinessLayer.DefaultBooks.DefaultBookStructure.Build(AssemblyName, CLS_TipoRetencion_DAL.BookName, CLS_TipoRetencion_DAL.BookName, BookTemplateVersion, CLS_TipoRetencion_DAL.BookName, {
                ("Clave", "Clave", CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.TYPE_String, 250, False),
                ("Descripcion", "Descripcion", CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.TYPE_String, 250, False)})
        End Function

    End Class

End Namespace
