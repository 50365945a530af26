''' <summary>
''' Accounting departments; the first commit lacks their declarations, so each holds its own name.
''' </summary>
Public Enum enumDepartamento
    GEN
End Enum
