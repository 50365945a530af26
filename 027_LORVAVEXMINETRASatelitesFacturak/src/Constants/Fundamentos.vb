''' <summary>
''' Names of the SAT modules; the first commit lacks their declarations, so each holds its own name.
''' </summary>
Public NotInheritable Class Fundamentos
    Public NotInheritable Class SAT_Modulos
        Public Const eBook As String = "eBook"
        Public Const Facturacion As String = "Facturacion"
    End Class
End Class
