''' <summary>
''' The SAT catalogue workbooks built into the satellite. The first commit holds none of them: each
''' is a blank placeholder, so loading a catalogue from its built-in copy fails (README).
''' </summary>
Public NotInheritable Class ExcelTemplates
    Public Shared ReadOnly SATRegimenFiscal As Byte() = {}
    Public Shared ReadOnly SATRiesgoPuesto As Byte() = {}
    Public Shared ReadOnly SATTipoContrato As Byte() = {}
    Public Shared ReadOnly SATTipoDeduccion As Byte() = {}
End Class
