''' <summary>
''' Operators of the report filters; the first commit lacks their declarations, so each holds its own name.
''' </summary>
Public Enum eFilterOperator
    Between
    Equal
End Enum
