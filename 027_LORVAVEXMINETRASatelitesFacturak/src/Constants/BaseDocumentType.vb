''' <summary>
''' Kinds of base documents; the first commit lacks their declarations, so each holds its own name.
''' </summary>
Public Enum BaseDocumentType
    Egreso
    Ingreso
    NotaCredito
    Serie
    Sucursal
End Enum
