''' <summary>Date intervals of the handlers.</summary>
Public Module Fechas

    Public Const INTERVALO_MES As DateInterval = DateInterval.Month

End Module
