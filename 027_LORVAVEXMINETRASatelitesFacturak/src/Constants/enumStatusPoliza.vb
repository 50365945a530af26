''' <summary>
''' Statuses of the accounting policies; the first commit lacks their declarations, so each holds its own name.
''' </summary>
Public Enum enumStatusPoliza
    Capturado
End Enum
