''' <summary>
''' Declares six CFD kinds numbered 1 to 6, so the default zero matches none of them.
''' </summary>
Public Enum TypeCFD As Integer
    Ingreso = 1
    Egreso = 2
    Traslado = 3
    Nomina = 4
    Pago = 5
    Gasto = 6
End Enum
