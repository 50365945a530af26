''' <summary>
''' Directions of the CFDs; the first commit lacks their declarations, so each holds its own name.
''' </summary>
Public Enum CFDDirections
    FacturasEmitidas
End Enum
