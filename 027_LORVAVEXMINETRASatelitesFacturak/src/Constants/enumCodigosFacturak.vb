''' <summary>
''' Codes of the Facturak helps and sections; the first commit lacks their declarations, so each holds its own name.
''' </summary>
Public NotInheritable Class enumCodigosFacturak
    Public NotInheritable Class Ayudas
        Public Const Ayuda_Digitalizador As String = "Ayuda_Digitalizador"
        Public Const Ayuda_REPs_CFDIs As String = "Ayuda_REPs_CFDIs"
    End Class
    Public NotInheritable Class Header
        Public Const Complemento_DOCUMENTO As String = "Complemento_DOCUMENTO"
        Public Const Comprobante As String = "Comprobante"
        Public Const Detalles As String = "Detalles"
    End Class
End Class
