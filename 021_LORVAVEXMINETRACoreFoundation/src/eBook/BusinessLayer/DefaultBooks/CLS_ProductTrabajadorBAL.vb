Namespace eBook.BusinessLayer.DefaultBooks
    Public Class CLS_ProductTrabajadorBAL
    End Class
End Namespace
