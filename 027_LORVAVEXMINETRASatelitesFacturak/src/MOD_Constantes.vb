''' <summary>Constants of the entities.</summary>
Public Module MOD_Constantes
    ''' <summary>
    ''' The kind of document an addenda is attached to (CLS_AddendaInfo.TipoComprobante, which holds
    ''' an operation type's number, or 0 for every operation type).
    ''' </summary>
    Public Enum eTipoComprobante
        ''' <summary>Every CFDI, whatever its operation type.</summary>
        CFDi = 0
    End Enum
End Module
