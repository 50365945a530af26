''' <summary>
''' Declares eight operation kinds numbered 1 to 8, so the default zero matches none of them.
''' </summary>
Public Enum TipoOperacion As Integer
    Factura = 1
    NotaCredito = 2
    NotaCargo = 3
    Traslado = 4
    Nomina = 5
    Pago = 6
    Retencion = 7
    Anticipos = 8
End Enum
