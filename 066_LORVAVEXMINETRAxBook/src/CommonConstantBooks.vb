''' <summary>Values of the integrator's invoice-type variable (Variables_TipoFactura).</summary>
Public NotInheritable Class CommonConstantBooks

    Public Const TsValueFacturaNormal As String = "Normal"
    Public Const TsValueFacturaServTot As String = "ServTot"

End Class
