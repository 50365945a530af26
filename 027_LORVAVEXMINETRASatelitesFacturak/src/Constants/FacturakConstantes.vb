''' <summary>
''' CFD versions; the first commit lacks their declarations, so each holds its own name.
''' </summary>
Public NotInheritable Class FacturakConstantes
    Public Const CFD_VERSION_2_0 As String = "CFD_VERSION_2_0"
    Public Const CFD_VERSION_2_2 As String = "CFD_VERSION_2_2"
    Public Const CFD_VERSION_3_0 As String = "CFD_VERSION_3_0"
    Public Const CFD_VERSION_3_2 As String = "CFD_VERSION_3_2"
    Public Const CFD_VERSION_3_3 As String = "CFD_VERSION_3_3"
End Class
