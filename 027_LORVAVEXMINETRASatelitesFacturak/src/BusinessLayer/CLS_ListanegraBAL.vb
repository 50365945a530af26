Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer
Imports System.Data.SqlClient
Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.EVRERA.[GLOBAL]
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer

Namespace BusinessLayer

    ''' <summary>
    ''' Business side of the black list: each call is handed on to CLS_ListanegraDAO.
    ''' </summary>
    Public Class CLS_ListanegraBAL

        Private dq As New CLS_ListanegraDAO

        Public Const BookTemplateVersion As String = "1.0.0.0"

        ''' <summary>The book CLS_ListanegraDAO reads and writes, with a template of its fields.</summary>
        Public Function GetBookStructure(ByVal AssemblyName As String) As CoreFoundation.eBook.BusinessLayer.CLS_BookStructure
            Return CoreFoundation.eBook.BusinessLayer.DefaultBooks.DefaultBookStructure.Build(AssemblyName, CLS_ListanegraDAO.BookName, CLS_ListanegraDAO.BookName, BookTemplateVersion, CLS_ListanegraDAO.BookName, {
                ("RFC", "RFC", CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.TYPE_String, 250, False),
                ("Nombre", "Nombre", CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.TYPE_String, 250, False),
                ("Tipo", "Tipo", CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.TYPE_String, 250, False)})
        End Function

    Public Property ConnectionString As String
        Get
            Return dq.ConnectionString
        End Get
        Set(value As String)
            dq.ConnectionString = value
        End Set
    End Property

        ''' <summary>Replaces the black list with the rows loaded beside its book (CLS_ListanegraDAO.UpdateBulk).</summary>
        Public Sub Save()
            dq.TruncateLista()
            dq.UpdateBulk()
        End Sub

    End Class

End Namespace
