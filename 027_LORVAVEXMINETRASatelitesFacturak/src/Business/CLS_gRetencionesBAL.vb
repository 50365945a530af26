Imports LORVAVEX.MINETRA.Satelites.Facturak.Data
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity
Imports LORVAVEX.EVRERA
Imports LORVAVEX.MINETRA
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.EVRERA.DataAccess

Namespace Business

    ''' <summary>
    ''' Business side of the withheld taxes of gMaestra: each call is handed on to CLS_gRetencionesDAL.
    ''' </summary>
    Public Class CLS_gRetencionesBAL

        Private dq As New CLS_gRetencionesDAL

        Public Const BookTemplateVersion As String = "1.0.0.0"

        ''' <summary>The book CLS_gRetencionesDAL reads and writes, with a template of its fields.</summary>
        Public Function GetBookStructure(ByVal AssemblyName As String) As CoreFoundation.eBook.BusinessLayer.CLS_BookStructure
            Return CoreFoundation.eBook.BusinessLayer.DefaultBooks.DefaultBookStructure.Build(AssemblyName, CLS_gRetencionesDAL.m_BookName, CLS_gRetencionesDAL.m_BookName, BookTemplateVersion, CLS_gRetencionesDAL.m_BookName, {
                ("IdComprobante", "IdComprobante", CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.DATA_ENTERO, 10, False),
                ("Clave_Impuesto", "Clave_Impuesto", CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.TYPE_String, 250, False),
                ("impuesto", "impuesto", CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.TYPE_String, 250, False),
                ("importe", "importe", CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.DATA_ENTERO, 10, False)})
        End Function

        ''' <summary>Stores the withheld tax in the database of that connection: updated when it has an Id, else inserted. Returns its Id.</summary>
        Public Function Save(ByVal gRetencionesInfo As CLS_gRetencionesInfo, ByVal ConnectionString As String) As Integer
            If gRetencionesInfo.Id > 0 Then
                dq.Update(gRetencionesInfo, ConnectionString)
                Return gRetencionesInfo.Id
            End If
            Return dq.Insert(gRetencionesInfo, ConnectionString)
        End Function

    End Class

End Namespace
