''' <summary>
''' Names of the product-supplier book; the first commit lacks their declarations, so each holds its own name.
''' </summary>
Public NotInheritable Class eKProductIInfo
    Public Const KProductSupplierAlias As String = "KProductSupplierAlias"
End Class
