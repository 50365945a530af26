''' <summary>
''' Statuses of the electronic documents; the first commit lacks their declarations, so each holds its own name.
''' </summary>
Public Enum ELECTRONIC_DOC_STATUS
    Timbrado
End Enum
