''' <summary>
''' Pendientes is 0, so a default value counts as pending.
''' </summary>
Public Enum eImportStatusCFD As Integer
    Pendientes = 0
    ConError = 1
End Enum
