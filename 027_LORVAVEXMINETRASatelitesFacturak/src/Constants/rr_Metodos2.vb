''' <summary>
''' Names of the localities, currencies and municipalities catalogues; the first commit lacks their declarations, so each holds its own name.
''' </summary>
Public NotInheritable Class rr_Metodos2
    Public Const DatosLocalidades As String = "DatosLocalidades"
    Public Const DatosMonedas As String = "DatosMonedas"
    Public Const DatosMunicipios As String = "DatosMunicipios"
    Public Const NombreModulo As String = "NombreModulo"
End Class
