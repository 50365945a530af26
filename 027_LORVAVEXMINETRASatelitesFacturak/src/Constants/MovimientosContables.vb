''' <summary>
''' Names of the accounting books; the first commit lacks their declarations, so each holds its own name.
''' </summary>
Public NotInheritable Class MovimientosContables
    Public NotInheritable Class InternalBooks
        Public Const ConfiguracionCertificados As String = "ConfiguracionCertificados"
    End Class
End Class
