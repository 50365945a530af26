Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entities
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.DataAccess

Namespace BusinessLayer

    ''' <summary>
    ''' Business side of the nationality types catalogue: each call is handed on to CLS_TipoNacionalidad_DAL.
    ''' </summary>
    Public Class CLS_TipoNacionalidad_BAL

        Private dq As New CLS_TipoNacionalidad_DAL

        Public Const BookTemplateVersion As String = "1.0.0.0"

        ''' <summary>The book CLS_TipoNacionalidad_DAL reads and writes, with a template of its fields.</summary>
        Public Function GetBookStructure(ByVal AssemblyName As String) As CoreFoundation.eBook.BusinessLayer.CLS_BookStructure
            Return CoreFoundation.eBook.BusinessLayer.DefaultBooks.DefaultBookStructure.Build(AssemblyName, CLS_TipoNacionalidad_DAL.BookName, CLS_TipoNacionalidad_DAL.BookName, BookTemplateVersion, CLS_TipoNacionalidad_DAL.BookName, {
                ("Nacionalidad", "Nacionalidad", CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.TYPE_String, 250, False)})
        End Function

    End Class

End Namespace
