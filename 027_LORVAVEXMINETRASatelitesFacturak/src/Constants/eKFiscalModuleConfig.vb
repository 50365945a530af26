''' <summary>
''' Names of the fiscal module configuration: the products-per-supplier book (CLS_ProductSupplier.BookName).
''' </summary>
Public NotInheritable Class eKFiscalModuleConfig
    Public Const KFiscalModuleAlias As String = "eProductSupplier"
End Class
