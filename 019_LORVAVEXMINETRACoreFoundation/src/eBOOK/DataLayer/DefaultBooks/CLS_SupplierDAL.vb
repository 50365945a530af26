Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks

Namespace eBOOK.DataLayer.DefaultBooks
    ''' <summary>The suppliers (book eSupplier).</summary>
    Public Class CLS_SupplierDAL
        Inherits CLS_BookDAL(Of CLS_SupplierInfo)

        Protected Overrides ReadOnly Property BookName As String
            Get
                Return eBook.BusinessLayer.DefaultBooks.CLS_SupplierBAL.BookName
            End Get
        End Property

        ''' <summary>The supplier with this RFC, or Nothing.</summary>
        Public Function GetByRfc(ByVal Rfc As String) As CLS_SupplierInfo
            Return Record(String.Format("{0} = @p0", Column("RFC")), Rfc)
        End Function
    End Class
End Namespace
