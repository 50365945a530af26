''' <summary>
''' Kinds of book structures; the first commit lacks their declarations, so each holds its own name.
''' </summary>
Public Enum ECLS_BookStructure_Kind
    Template
End Enum
