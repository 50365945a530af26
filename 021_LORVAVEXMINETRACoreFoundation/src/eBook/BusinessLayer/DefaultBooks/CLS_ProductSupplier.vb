Namespace eBook.BusinessLayer.DefaultBooks
    Public Class CLS_ProductSupplier
    End Class
End Namespace
