''' <summary>
''' Statuses of the accounted documents; the first commit lacks their declarations, so each holds its own name.
''' </summary>
Public Enum eEstatusDocto
    Cancelado
    CCP
    Pagado
    Plazo
End Enum
