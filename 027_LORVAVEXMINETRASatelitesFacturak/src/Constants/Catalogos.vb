''' <summary>
''' Names of the foreign-trade catalogues; the first commit lacks their declarations, so each holds its own name.
''' </summary>
Public NotInheritable Class Catalogos
    Public Const Estados As String = "Estados"
    Public Const FraccionesArancelarias As String = "FraccionesArancelarias"
    Public Const Incoterms As String = "Incoterms"
    Public Const NombreModulo As String = "NombreModulo"
    Public Const PrefijoCodigo As String = "PrefijoCodigo"
End Class
