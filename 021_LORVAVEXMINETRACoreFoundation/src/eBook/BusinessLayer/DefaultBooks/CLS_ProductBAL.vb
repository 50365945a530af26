Namespace eBook.BusinessLayer.DefaultBooks
    Public Class CLS_ProductBAL
    End Class
End Namespace
