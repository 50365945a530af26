Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer
Imports System.Data.SqlClient
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.EVRERA.DataAccess

Namespace BusinessLayer

    ''' <summary>
    ''' Business side of the related documents: each call is handed on to CLS_DocumentoRelacionDAO.
    ''' </summary>
    Public Class CLS_DocumentoRelacionBAL

        Private dq As New CLS_DocumentoRelacionDAO

        Public Const BookTemplateVersion As String = "1.0.0.0"

        ''' <summary>The book CLS_DocumentoRelacionDAO reads and writes, with a template of its fields.</summary>
        Public Function GetBookStructure(ByVal AssemblyName As String) As CoreFoundation.eBook.BusinessLayer.CLS_BookStructure
            Return CoreFoundation.eBook.BusinessLayer.DefaultBooks.DefaultBookStructure.Build(AssemblyName, CLS_DocumentoRelacionDAO.m_BookNamePrefix, CLS_DocumentoRelacionDAO.m_BookNamePrefix, BookTemplateVersion, CLS_DocumentoRelacionDAO.m_BookNamePrefix, {
                ("ComprobanteBookId", "ComprobanteBookId", CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.TYPE_String, 250, False),
                ("ComprobanteId", "ComprobanteId", CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.TYPE_String, 250, False),
                ("FolioSeries", "FolioSeries", CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.TYPE_String, 250, False),
                ("FolioNumber", "FolioNumber", CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.TYPE_String, 250, False),
                ("InvoiceDate", "InvoiceDate", CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.eFieldType.DATETIME, 20, False),
                ("ReceptorRFC", "ReceptorRFC", CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.TYPE_String, 250, False),
                ("ReceptorName", "ReceptorName", CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.TYPE_String, 250, False),
                ("SubTotal", "SubTotal", CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.TYPE_String, 250, False),
                ("IVA", "IVA", CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.TYPE_String, 250, False),
                ("Total", "Total", CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.TYPE_String, 250, False),
                ("UUID", "UUID", CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.TYPE_String, 250, False),
                ("FechaTimbrado", "FechaTimbrado", CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.eFieldType.DATETIME, 20, False),
                ("Moneda", "Moneda", CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.TYPE_String, 250, False),
                ("Paridad", "Paridad", CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.TYPE_String, 250, False),
                ("OperationBookId", "OperationBookId", CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.TYPE_String, 250, False),
                ("OperationId", "OperationId", CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.TYPE_String, 250, False),
                ("TipoRelacion", "TipoRelacion", CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.TYPE_String, 250, False),
                ("Monto", "Monto", CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.TYPE_String, 250, False),
                ("IsGenerated", "IsGenerated", CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.TYPE_String, 250, False)})
        End Function

    End Class

End Namespace
