''' <summary>
''' Data types of the vehicle complement fields; the first commit lacks their declarations, so each holds its own name.
''' </summary>
Public Enum cDatatype
    Numeric
    [String]
End Enum
