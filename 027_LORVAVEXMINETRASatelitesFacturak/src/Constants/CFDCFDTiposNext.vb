''' <summary>
''' The SAT's disability types of the payroll complement (c_TipoIncapacidad).
''' </summary>
Public NotInheritable Class CFDCFDTiposNext
    Public NotInheritable Class c_TipoIncapacidad
        Public Const Enfermedad_General As String = "02"
        Public Const Maternidad As String = "03"
        Public Const Riesgo_de_trabajo As String = "01"
    End Class
End Class
