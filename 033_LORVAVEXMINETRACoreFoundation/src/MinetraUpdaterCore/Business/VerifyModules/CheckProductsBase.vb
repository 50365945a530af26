' Base for product sources; its default GetProducts returns an empty list.
Imports LORVAVEX.MINETRA.CoreFoundation.MinetraUpdaterCore.Entities.Response

Namespace MinetraUpdaterCore.Business.VerifyModules
Public MustInherit Class CheckProductsBase

    Public Overridable Function GetProducts() As List(Of Product)
        Return New List(Of Product)
    End Function

End Class
End Namespace
