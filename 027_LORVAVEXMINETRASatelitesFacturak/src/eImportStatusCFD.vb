''' <summary>
''' Pendientes is 0, so a default value counts as pending.
''' </summary>
Public Enum eImportStatusCFD As Integer
    Pendientes = 0
    ConError = 1
    ''' <summary>No status filter: the data class reads the rows of every status.</summary>
    Unknown = -1
End Enum
