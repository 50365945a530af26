Imports LORVAVEX.MINETRA.Satelites.Facturak.Data
Imports LORVAVEX.MINETRA.Satelites.Facturak.[Entity]
Imports CFDLib
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK
Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.MINETRA.CoreFoundation.Common

Namespace Business

    ''' <summary>
    ''' Business side of the transferred taxes of gMaestra: each call is handed on to CLS_gTrasladosDAL.
    ''' </summary>
    Public Class CLS_gTrasladosBAL

        Private dq As New CLS_gTrasladosDAL

        Public Const BookTemplateVersion As String = "1.0.0.0"

        ''' <summary>The book CLS_gTrasladosDAL reads and writes, with a template of its fields.</summary>
        Public Function GetBookStructure(ByVal AssemblyName As String) As CoreFoundation.eBook.BusinessLayer.CLS_BookStructure
            Return CoreFoundation.eBook.BusinessLayer.DefaultBooks.DefaultBookStructure.Build(AssemblyName, CLS_gTrasladosDAL.m_BookName, CLS_gTrasladosDAL.m_BookName, BookTemplateVersion, CLS_gTrasladosDAL.m_BookName, {
                ("IdComprobante", "IdComprobante", CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.TYPE_String, 250, False),
                ("Clave_Impuesto", "Clave_Impuesto", CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.TYPE_String, 250, False),
                ("impuesto", "impuesto", CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.TYPE_String, 250, False),
                ("Tipo Factor", "Tipo Factor", CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.TYPE_String, 250, False),
                ("tasa", "tasa", CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.TYPE_String, 250, False),
                ("importe", "importe", CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.TYPE_String, 250, False)})
        End Function

        ''' <summary>Stores the transferred tax in the database of that connection: updated when it has an Id, else inserted. Returns its Id.</summary>
        Public Function Save(ByVal gTrasladosInfo As CLS_gTrasladosInfo, ByVal ConnectionString As String) As Integer
            If gTrasladosInfo.Id > 0 Then
                dq.ConnectionString = ConnectionString
                dq.Update(gTrasladosInfo)
                Return gTrasladosInfo.Id
            End If
            Return dq.Insert(gTrasladosInfo, ConnectionString)
        End Function

    End Class

End Namespace
