''' <summary>
''' A kind of relation between CFDIs (SAT c_TipoRelacion): its code, description and note.
''' </summary>
Public Class CLS_TipoRelacionInfo
End Class
