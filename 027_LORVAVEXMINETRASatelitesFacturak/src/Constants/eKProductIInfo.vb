''' <summary>
''' Names of the product-supplier book: the title of its Guardata subset.
''' </summary>
Public NotInheritable Class eKProductIInfo
    Public Const KProductSupplierAlias As String = "Productos proveedores"
End Class
