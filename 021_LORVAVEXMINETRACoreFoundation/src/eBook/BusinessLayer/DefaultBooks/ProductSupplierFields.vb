Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks

Namespace eBook.BusinessLayer.DefaultBooks
    ''' <summary>
    ''' The supplier's columns of the books of products per supplier and per worker: the supplier's
    ''' RFC, name and key are the products' own columns; the rest hold their own names.
    ''' </summary>
    Public Class ProductSupplierFields
        Public ReadOnly Property SupplierFiscalCode As String = CLS_ProductInfo.FieldName.RFCProveedor
        Public ReadOnly Property SupplierName As String = CLS_ProductInfo.FieldName.RazonSocialProveedor
        Public ReadOnly Property SupplierCode As String = CLS_ProductInfo.FieldName.Code
        Public ReadOnly Property SupplierAddress As String = "SupplierAddress"
        Public ReadOnly Property SupplierDistrict As String = "SupplierDistrict"
        Public ReadOnly Property SupplierZone As String = "SupplierZone"
        Public ReadOnly Property SupplierCountry As String = "SupplierCountry"
        Public ReadOnly Property SupplierEmail As String = "SupplierEmail"
        Public ReadOnly Property SupplierPhone As String = "SupplierPhone"
    End Class
End Namespace
