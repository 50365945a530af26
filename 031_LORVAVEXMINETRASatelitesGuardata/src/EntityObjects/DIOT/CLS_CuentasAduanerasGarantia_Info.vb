Namespace EntityObjects.DIOT
''' <summary>
''' Customs guarantee account record of a declaration line.
''' </summary>
Public Class CLS_CuentasAduanerasGarantia_Info

    Public Property Id As Integer
    Public Property Clave As String
    Public Property Patente As String
    Public Property Pedimento As String
    Public Property SeccionAduanera As String
    Public Property Fraccion As String
    Public Property SecuenciaFraccion As Double
    Public Property InstitucionEmisora As String
    Public Property NumeroCuenta As String
    Public Property FolioConstancia As String
    Public Property FechaConstancia As Date
    Public Property ClaveGarantia As Double
    Public Property ValorUnitarioTitulo As Double
    Public Property TotalGarantia As Double
    Public Property CantidadUnidadesMedida As Double
    Public Property TitulosAsignados As Double
    Public Property FechaPagoReal As Date

End Class
End Namespace
