Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer
Imports System.Data.SqlClient
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.EVRERA.DataAccess

Namespace BusinessLayer

    ''' <summary>
    ''' Business side of the series each user may use: each call is handed on to CLS_UserSerieDAO.
    ''' </summary>
    Public Class CLS_UserSerieBAL

        Private dq As New CLS_UserSerieDAO

        Public Function GetUserSerie(ByVal Filtro As String) As List(Of EntityObjects.CLS_UserSerieInfo)
            Return dq.GetUserSerie(Filtro)
        End Function

        ''' <summary>Removes the rows that Filtro (a condition on the book's columns) selects; AuditaNET's user window (xANC220010) clears a user's rows before saving the checked ones.</summary>
        Public Function DeleteByUser(ByVal Filtro As String) As Integer
            Return dq.DeleteByUser(Filtro)
        End Function

        ''' <summary>Inserts a new row (Id 0) or rewrites a stored one.</summary>
        Public Function Save(ByVal Info As EntityObjects.CLS_UserSerieInfo) As Integer
            If Info.Id > 0 Then Return dq.Update(Info)
            Return dq.Insert(Info)
        End Function

        Public Const BookTemplateVersion As String = "1.0.0.0"

        ''' <summary>The book CLS_UserSerieDAO reads and writes, with a template of its fields.</summary>
        Public Function GetBookStructure(ByVal AssemblyName As String) As CoreFoundation.eBook.BusinessLayer.CLS_BookStructure
            Return CoreFoundation.eBook.BusinessLayer.DefaultBooks.DefaultBookStructure.Build(AssemblyName, CLS_UserSerieDAO.m_BookNamePrefix, CLS_UserSerieDAO.m_BookNamePrefix, BookTemplateVersion, CLS_UserSerieDAO.m_BookNamePrefix, {
                ("NOMBRESERIE", "NOMBRESERIE", CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.TYPE_String, 250, False),
                ("VALUESERIE", "VALUESERIE", CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.TYPE_String, 250, False)})
        End Function

    Public Property ConnectionString As String
        Get
            Return dq.ConnectionString
        End Get
        Set(value As String)
            dq.ConnectionString = value
        End Set
    End Property

    End Class

End Namespace
