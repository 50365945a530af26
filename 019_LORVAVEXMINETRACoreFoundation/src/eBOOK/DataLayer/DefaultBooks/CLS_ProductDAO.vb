Namespace eBOOK.DataLayer.DefaultBooks
    Public Class CLS_ProductDAO
    End Class
End Namespace
