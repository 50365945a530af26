''' <summary>The tables of the operations that payments (operaciones_pagos) hang from.</summary>
Public NotInheritable Class Operacion
    Private Sub New()
    End Sub

    ''' <summary>The operations' table, which operaciones_pagos joins by operacion_id.</summary>
    Public Const RTABLE_NAME As String = "operaciones"
End Class
