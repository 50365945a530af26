''' <summary>
''' Kinds of book entities; the first commit lacks their declarations, so each holds its own name.
''' </summary>
Public Enum eBooksEntity_Type
    Recordset
End Enum
