Imports LORVAVEX.MINETRA.Satelites.Facturak.Data
Imports LORVAVEX.EVRERA.DataAccess
Imports System.Data.SqlClient
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.SystemMapping
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity

Namespace Business

    ''' <summary>
    ''' Business side of the import log: each call is handed on to CLS_BitacoraDAL.
    ''' </summary>
    Public Class CLS_BitacoraBAL

        Private dq As New CLS_BitacoraDAL

        Public Property ConnectionString As String
            Get
                Return dq.ConnectionString
            End Get
            Set(value As String)
                dq.ConnectionString = value
            End Set
        End Property

        Public Const BookTemplateVersion As String = "1.0.0.0"

        ''' <summary>The book CLS_BitacoraDAL reads and writes, with a template of its fields.</summary>
        Public Function GetBookStructure(ByVal AssemblyName As String) As CoreFoundation.eBook.BusinessLayer.CLS_BookStructure
            Return CoreFoundation.eBook.BusinessLayer.DefaultBooks.DefaultBookStructure.Build(AssemblyName, CLS_BitacoraDAL.m_BookName, CLS_BitacoraDAL.m_BookName, BookTemplateVersion, CLS_BitacoraDAL.m_BookName, {
                ("FechaImportacion", "FechaImportacion", CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.eFieldType.DATETIME, 20, False),
                ("FileName", "FileName", CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.TYPE_String, 250, False),
                ("FullFileName", "FullFileName", CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.TYPE_String, 250, False),
                ("IdgMaestra", "IdgMaestra", CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.DATA_ENTERO, 10, False),
                ("Message", "Message", CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.TYPE_String, 250, False),
                ("XML", "XML", CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.TYPE_String, 250, False),
                ("Origen", "Origen", CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.TYPE_String, 250, False),
                ("gUsuario", "gUsuario", CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.TYPE_String, 250, False),
                ("Evento", "Evento", CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.TYPE_String, 250, False),
                ("FechaDeEvento", "FechaDeEvento", CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.eFieldType.DATETIME, 20, False),
                ("SolicitudId", "SolicitudId", CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.DATA_ENTERO, 10, False)})
        End Function

        ''' <summary>Stores the log entry: updated when it has an Id, else inserted. Returns its Id.</summary>
        Public Function Save(ByVal BitacoraInfo As CLS_BitacoraInfo) As Integer
            If BitacoraInfo.Id > 0 Then
                dq.Update(BitacoraInfo)
                Return BitacoraInfo.Id
            End If
            Return dq.Insert(BitacoraInfo)
        End Function

    End Class

End Namespace
