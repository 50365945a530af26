''' <summary>
''' Kinds of accounting policies; the first commit lacks their declarations, so each holds its own name.
''' </summary>
Public Enum enumTipoPoliza
    PolizaCancela
    PolizaNormal
End Enum
