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

        ''' <summary>Brings the log's book up to its template, the way the installer checks each book.</summary>
        Public Sub AltergBitacora()
            Dim Created As Boolean
            Call New CoreFoundation.eBook.BusinessLayer.CLS_Book().VerifyBookStruct(GetBookStructure(GetType(CLS_BitacoraBAL).Assembly.GetName().Name), Created)
        End Sub

        ''' <summary>
        ''' The subset over the log's book, found by its code (the index names it, several logs can
        ''' have one each) or created read-only when missing. Nothing when the book is not registered.
        ''' </summary>
        Public Function GetOrCreateBitacoraSubset(ByVal Index As Integer) As CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetInfo
            Dim Code As String = String.Format("{0} {1}", CLS_BitacoraDAL.m_BookName, Index)
            Dim SubsetBAL As New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_SubSet
            Dim Entity As CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetInfo = SubsetBAL.GetSubSetConfiguration(Code)
            If Entity IsNot Nothing Then Return Entity
            Dim BookId As Integer = New CoreFoundation.eBook.BusinessLayer.CLS_Book().GetId(CLS_BitacoraDAL.m_BookName)
            If BookId <= 0 Then Return Nothing
            Entity = New CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetInfo With {
                .Code = Code, .Title = "Bitácora de importación", .AllowEdit = False, .AllowNew = False,
                .DisplayExcelButton = True, .DisplayPreviewButton = True, .SourceId = BookId,
                .SourceType = CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetInfo.eSubSetSourceType.Bitacora}
            Entity.Id = SubsetBAL.Save(Entity)
            Return Entity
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
