Namespace EntityObjects.cfdRetencionV1
    ''' <summary>The names of the retention CFDI's nodes that the import looks for: its root element.</summary>
    Public NotInheritable Class CFDIRetencion
        Public Const Comprobante As String = "Retenciones"
    End Class
End Namespace
