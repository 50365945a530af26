Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Interfaces
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Common
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Interfaces

Namespace BusinessLayer.Interfaces

    ''' <summary>
    ''' Business side of the Alpha interface's log: each call is handed on to CLS_BitacoraInterfaseAlphaDAL.
    ''' </summary>
    Public Class CLS_BitacoraInterfaseAlphaBAL

        Private dq As New CLS_BitacoraInterfaseAlphaDAL

        Public Const BookTemplateVersion As String = "1.0.0.0"

        ''' <summary>The book CLS_BitacoraInterfaseAlphaDAL reads and writes, with a template of its fields.</summary>
        Public Function GetBookStructure(ByVal AssemblyName As String) As CoreFoundation.eBook.BusinessLayer.CLS_BookStructure
            Return CoreFoundation.eBook.BusinessLayer.DefaultBooks.DefaultBookStructure.Build(AssemblyName, CLS_BitacoraInterfaseAlphaDAL.m_BookName, CLS_BitacoraInterfaseAlphaDAL.m_BookName, BookTemplateVersion, CLS_BitacoraInterfaseAlphaDAL.m_BookName, {
                ("FechaDeEvento", "FechaDeEvento", CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.TYPE_String, 250, False),
                ("Origen", "Origen", CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.TYPE_String, 250, False),
                ("Evento", "Evento", CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.TYPE_String, 250, False),
                ("Descripcion", "Descripcion", CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.TYPE_String, 250, False),
                ("UsuarioEvento", "UsuarioEvento", CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.TYPE_String, 250, False),
                ("Message", "Message", CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.TYPE_String, 250, False)})
        End Function

    End Class

End Namespace
