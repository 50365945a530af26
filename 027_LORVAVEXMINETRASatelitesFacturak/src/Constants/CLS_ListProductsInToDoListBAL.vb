''' <summary>
''' Values of the products to-do list; the first commit lacks their declarations, so each holds its own name.
''' </summary>
Public NotInheritable Class CLS_ListProductsInToDoListBAL
    Public Const SinNumeroIdentificacion As String = "SinNumeroIdentificacion"
End Class
