''' <summary>
''' Names of the general catalogues' books. The first commit lacks their declarations; each holds its own name.
''' </summary>
Public NotInheritable Class Book
    Public NotInheritable Class Catalogos_Generales
        Public Const Conceptos_de_Facturacion As String = "Conceptos_de_Facturacion"
    End Class
    Public Const Interfaz_Facturacion As String = "Interfaz_Facturacion"
End Class
